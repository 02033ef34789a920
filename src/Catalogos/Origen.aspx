<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Origen" %>
<html>
<head><title>Orígenes</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDOrigen" SortExpression="IDOrigen">
                <ItemTemplate><asp:HyperLink id="lnkIDOrigen" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDOrigen") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Origen_ABC.aspx?IDOrigen=" + DataBinder.Eval(Container.DataItem, "IDOrigen") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoOrigen" HeaderText="IDTipoOrigen" SortExpression="IDTipoOrigen" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="IDPrioridad" HeaderText="IDPrioridad" SortExpression="IDPrioridad" />
            <asp:BoundColumn DataField="NombrePrioridad" HeaderText="NombrePrioridad" />
            <asp:BoundColumn DataField="IDZona" HeaderText="IDZona" SortExpression="IDZona" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="NombreZona" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Origen_ABC.aspx?IDOrigen=0'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
