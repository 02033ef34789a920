<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Destino" %>
<html>
<head><title>Destinos</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDestino" SortExpression="IDDestino">
                <ItemTemplate><asp:HyperLink id="lnkIDDestino" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDestino") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Destino_ABC.aspx?IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoDestino" HeaderText="IDTipoDestino" SortExpression="IDTipoDestino" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="IDPrioridad" HeaderText="IDPrioridad" SortExpression="IDPrioridad" />
            <asp:BoundColumn DataField="NombrePrioridad" HeaderText="NombrePrioridad" />
            <asp:BoundColumn DataField="IDZona" HeaderText="IDZona" SortExpression="IDZona" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="NombreZona" />
            <asp:BoundColumn DataField="DiasCaducidad" HeaderText="DiasCaducidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Destino_ABC.aspx?IDDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
