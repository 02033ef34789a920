<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ClienteDestino" %>
<html>
<head><title>Clientes destino</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDClienteDestino" SortExpression="IDClienteDestino">
                <ItemTemplate><asp:HyperLink id="lnkIDClienteDestino" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDClienteDestino") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ClienteDestino_ABC.aspx?IDClienteDestino=" + DataBinder.Eval(Container.DataItem, "IDClienteDestino") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoDestino" HeaderText="IDTipoDestino" SortExpression="IDTipoDestino" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="IDPrioridad" HeaderText="IDPrioridad" SortExpression="IDPrioridad" />
            <asp:BoundColumn DataField="NombrePrioridad" HeaderText="NombrePrioridad" />
            <asp:BoundColumn DataField="IDZona" HeaderText="IDZona" SortExpression="IDZona" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="NombreZona" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ClienteDestino_ABC.aspx?IDClienteDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
