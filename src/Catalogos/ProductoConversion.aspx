<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ProductoConversion" %>
<html>
<head><title>Productos de conversión</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoConversion_ABC.aspx?IDBodega=0&IDCompania=0&IDProductoOrigen=0&IDProductoDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="PC.IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProductoOrigen" SortExpression="PC.IDProductoOrigen">
                <ItemTemplate><asp:HyperLink id="lnkProductoOrigen" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProductoOrigen") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ProductoConversion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProductoOrigen=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProductoOrigen").ToString()) + "&IDProductoDestino=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProductoDestino").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProductoOrigen" HeaderText="NombreProductoOrigen" SortExpression="NombreProductoOrigen" />
            <asp:BoundColumn DataField="IDProductoDestino" HeaderText="IDProductoDestino" SortExpression="PC.IDProductoDestino" />
            <asp:BoundColumn DataField="NombreProductoDestino" HeaderText="NombreProductoDestino" SortExpression="NombreProductoDestino" />
            <asp:BoundColumn DataField="FactorConversion" HeaderText="FactorConversion" SortExpression="FactorConversion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
