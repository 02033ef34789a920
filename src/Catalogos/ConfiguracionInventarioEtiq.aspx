<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionInventarioEtiq" %>
<html>
<head><title>Etiquetas de inventario por bodega y compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionInventarioEtiq_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoInventario=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:TemplateColumn HeaderText="NombreBodega" SortExpression="NombreBodega">
                <ItemTemplate><asp:HyperLink id="lnkNombreBodega" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "NombreBodega") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionInventarioEtiq_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoInventario=" + DataBinder.Eval(Container.DataItem, "IDTipoInventario") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoInventario" HeaderText="IDTipoInventario" SortExpression="IDTipoInventario" />
            <asp:BoundColumn DataField="NombreTipoInventario" HeaderText="NombreTipoInventario" />
            <asp:BoundColumn DataField="IDEtiqueta" HeaderText="IDEtiqueta" SortExpression="IDEtiqueta" />
            <asp:BoundColumn DataField="NombreEtiqueta" HeaderText="NombreEtiqueta" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
