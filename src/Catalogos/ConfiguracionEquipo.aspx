<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionEquipo" %>
<html>
<head><title>Configuración de equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionEquipo_ABC.aspx?IDEquipo=0&IDConfiguracionEquipo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" SortExpression="IDEquipo" />
            <asp:BoundColumn DataField="NombreEquipo" HeaderText="NombreEquipo" SortExpression="NombreEquipo" />
            <asp:TemplateColumn HeaderText="IDConfiguracionEquipo" SortExpression="IDConfiguracionEquipo">
                <ItemTemplate><asp:HyperLink id="lnkIDConfiguracionEquipo" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDConfiguracionEquipo") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionEquipo_ABC.aspx?IDEquipo=" + DataBinder.Eval(Container.DataItem, "IDEquipo") + "&IDConfiguracionEquipo=" + DataBinder.Eval(Container.DataItem, "IDConfiguracionEquipo") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDLineaVenta" HeaderText="IDLineaVenta" SortExpression="IDLineaVenta" />
            <asp:BoundColumn DataField="NombreLineaVenta" HeaderText="NombreLineaVenta" />
            <asp:BoundColumn DataField="IDTipoTarea" HeaderText="IDTipoTarea" SortExpression="IDTipoTarea" />
            <asp:BoundColumn DataField="NombreTipoTarea" HeaderText="NombreTipoTarea" />
            <asp:BoundColumn DataField="IDTipoMovimiento" HeaderText="IDTipoMovimiento" SortExpression="IDTipoMovimiento" />
            <asp:BoundColumn DataField="NombreTipoMovimiento" HeaderText="NombreTipoMovimiento" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
