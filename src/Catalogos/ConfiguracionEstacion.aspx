<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionEstacion" %>
<html>
<head><title>Configuración de estación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionEstacion_ABC.aspx?IDBodega=0&IDEstacion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDEstacion" SortExpression="IDEstacion">
                <ItemTemplate><asp:HyperLink id="lnkIDEstacion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEstacion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionEstacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDEstacion=" + DataBinder.Eval(Container.DataItem, "IDEstacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreEstacion" HeaderText="NombreEstacion" SortExpression="NombreEstacion" />
            <asp:BoundColumn DataField="IDPrioridadSurtidoEmbarque" HeaderText="IDPrioridadSurtidoEmbarque" />
            <asp:BoundColumn DataField="NombrePrioridadSurtidoEmbarque" HeaderText="NombrePrioridadSurtidoEmbarque" />
            <asp:BoundColumn DataField="IDPrioridadSurtidoConsolidado" HeaderText="IDPrioridadSurtidoConsolidado" />
            <asp:BoundColumn DataField="NombrePrioridadSurtidoConsolidado" HeaderText="NombrePrioridadSurtidoConsolidado" />
            <asp:BoundColumn DataField="SurtidoConsConEtiqMtra" HeaderText="SurtidoConsConEtiqMtra" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
