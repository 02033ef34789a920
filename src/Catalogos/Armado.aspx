<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Armado" %>
<html>
<head><title>Armados</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0&Url=/LORSANIX/Catalogos/Armado.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDArmado" SortExpression="IDArmado">
                <ItemTemplate><asp:HyperLink id="lnkIDArmado" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDArmado") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=" + DataBinder.Eval(Container.DataItem, "IDArmado") + "&Url=/LORSANIX/Catalogos/Armado.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" SortExpression="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" SortExpression="UnidadXCaja" />
            <asp:BoundColumn DataField="CamaConjunto" HeaderText="CamaConjunto" SortExpression="CamaConjunto" />
            <asp:BoundColumn DataField="IDUnidadTiempo" HeaderText="IDUnidadTiempo" SortExpression="IDUnidadTiempo" />
            <asp:BoundColumn DataField="NombreUnidad" HeaderText="NombreUnidad" />
            <asp:BoundColumn DataField="DUN14" HeaderText="DUN14" SortExpression="DUN14" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
