<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UnidadProducto" %>
<html>
<head><title>Unidades de producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/UnidadProducto_ABC.aspx?IDUnidadProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDUnidadProducto" SortExpression="IDUnidadProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDUnidadProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUnidadProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/UnidadProducto_ABC.aspx?IDUnidadProducto=" + DataBinder.Eval(Container.DataItem, "IDUnidadProducto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDUnidadMedidaIngreso" HeaderText="IDUnidadMedidaIngreso" SortExpression="IDUnidadMedidaIngreso" />
            <asp:BoundColumn DataField="UnidadMedidaIngreso" HeaderText="UnidadMedidaIngreso" SortExpression="UnidadMedidaIngreso" />
            <asp:BoundColumn DataField="IDUnidadMedidaSalida" HeaderText="IDUnidadMedidaSalida" SortExpression="IDUnidadMedidaSalida" />
            <asp:BoundColumn DataField="UnidadMedidaSalida" HeaderText="UnidadMedidaSalida" SortExpression="UnidadMedidaSalida" />
            <asp:BoundColumn DataField="FactorIngresoAlmacen" HeaderText="FactorIngresoAlmacen" SortExpression="FactorIngresoAlmacen" />
            <asp:BoundColumn DataField="FactorSalidaAlmacen" HeaderText="FactorSalidaAlmacen" SortExpression="FactorSalidaAlmacen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
