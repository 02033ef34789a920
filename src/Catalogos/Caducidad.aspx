<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Caducidad" %>
<html>
<head><title>Caducidades</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Caducidad_ABC.aspx?IDCaducidad=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDCaducidad" SortExpression="IDCaducidad">
                <ItemTemplate><asp:HyperLink id="lnkCaducidad" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDCaducidad") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Caducidad_ABC.aspx?IDCaducidad=" + DataBinder.Eval(Container.DataItem, "IDCaducidad") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DiasReanalisis" HeaderText="DiasReanalisis" SortExpression="DiasReanalisis" />
            <asp:BoundColumn DataField="DiasCaducidad" HeaderText="DiasCaducidad" SortExpression="DiasCaducidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
