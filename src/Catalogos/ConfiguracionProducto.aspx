<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionProducto" %>
<html>
<head><title>Configuración de productos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/ConfiguracionProducto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") + "&Url=/LORSANIX/Catalogos/ConfiguracionProducto.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="IDEtiqueta" HeaderText="IDEtiqueta" SortExpression="IDEtiqueta" />
            <asp:BoundColumn DataField="NombreEtiqueta" HeaderText="NombreEtiqueta" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="DiasInventarioSeguro" HeaderText="DiasInventarioSeguro" SortExpression="DiasInventarioSeguro" />
            <asp:BoundColumn DataField="DiasEntregaProveedor" HeaderText="DiasEntregaProveedor" SortExpression="DiasEntregaProveedor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta1" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/ConfiguracionProducto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
