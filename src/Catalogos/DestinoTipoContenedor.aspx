<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.DestinoTipoContenedor" %>
<html>
<head><title>Tipos de contenedor por destino</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:TemplateColumn HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor">
                <ItemTemplate><asp:HyperLink id="lnkIDTipoContenedor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoContenedor") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/DestinoTipoContenedor_ABC.aspx?IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/DestinoTipoContenedor_ABC.aspx?IDDestino=0&IDTipoContenedor=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
