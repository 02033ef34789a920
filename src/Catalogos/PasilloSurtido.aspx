<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PasilloSurtido" %>
<html>
<head><title>Pasillos de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/PasilloSurtido_ABC.aspx?IDBodega=0&IDUbicacion=0&IDCompania=0&IDProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDUbicacion" SortExpression="IDUbicacion">
                <ItemTemplate><asp:HyperLink id="lnkPasilloSurtido" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/PasilloSurtido_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDTipoReposicion" HeaderText="IDTipoReposicion" />
            <asp:BoundColumn DataField="NombreTipoReposicion" HeaderText="NombreTipoReposicion" />
            <asp:BoundColumn DataField="Minimo" HeaderText="Minimo" />
            <asp:BoundColumn DataField="Reordenar" HeaderText="Reordenar" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" />
            <asp:BoundColumn DataField="DisponibleSurtido" HeaderText="DisponibleSurtido" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
