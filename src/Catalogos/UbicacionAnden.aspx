<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UbicacionAnden" %>
<html>
<head><title>Ubicaciones de andén</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/UbicacionAnden_ABC.aspx?IDBodega=0&IDUbicacion=0&IDAnden=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDUbicacion" SortExpression="IDUbicacion">
                <ItemTemplate><asp:HyperLink id="lnkIDUbicacion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/UbicacionAnden_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="Capacidad" HeaderText="Capacidad" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
