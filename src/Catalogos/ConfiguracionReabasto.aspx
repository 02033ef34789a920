<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionReabasto" %>
<html>
<head><title>Configuración de reabasto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionReabasto_ABC.aspx?IDBodega=0&IDEstacion=0&IDTipoReabasto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDEstacion" SortExpression="IDEstacion">
                <ItemTemplate><asp:HyperLink id="lnkIDEstacion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEstacion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionReabasto_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDEstacion=" + DataBinder.Eval(Container.DataItem, "IDEstacion") + "&IDTipoReabasto=" + DataBinder.Eval(Container.DataItem, "IDTipoReabasto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreEstacion" HeaderText="NombreEstacion" SortExpression="NombreEstacion" />
            <asp:BoundColumn DataField="IDTipoReabasto" HeaderText="IDTipoReabasto" />
            <asp:BoundColumn DataField="IDPrioridadReabasto" HeaderText="IDPrioridadReabasto" SortExpression="IDPrioridadReabasto" />
            <asp:BoundColumn DataField="NombrePrioridadReabasto" HeaderText="NombrePrioridadReabasto" />
            <asp:BoundColumn DataField="UtilizarContenedor" HeaderText="UtilizarContenedor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
