<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionInventario" %>
<html>
<head><title>Configuración de inventario</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionInventario_ABC.aspx?IDCompania=0&IDProducto=0&IDTipoInventario=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionInventario_ABC.aspx?IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") + "&IDTipoInventario=" + DataBinder.Eval(Container.DataItem, "IDTipoInventario") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="IDTipoInventario" HeaderText="IDTipoInventario" SortExpression="IDTipoInventario" />
            <asp:BoundColumn DataField="NombreTipoInventario" HeaderText="NombreTipoInventario" />
            <asp:BoundColumn DataField="SolicitaEstadoCalidad" HeaderText="SolicitaEstadoCalidad" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="SolicitaTipoContenedor" HeaderText="SolicitaTipoContenedor" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" />
            <asp:BoundColumn DataField="SolicitaLoteFabricante" HeaderText="SolicitaLoteFabricante" />
            <asp:BoundColumn DataField="SolicitaLoteProveedor" HeaderText="SolicitaLoteProveedor" />
            <asp:BoundColumn DataField="SolicitaArmado" HeaderText="SolicitaArmado" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" />
            <asp:BoundColumn DataField="SolicitaFechaCaducidad" HeaderText="SolicitaFechaCaducidad" />
            <asp:BoundColumn DataField="SolicitaFechaReanalisis" HeaderText="SolicitaFechaReanalisis" />
            <asp:BoundColumn DataField="InventarioPorPieza" HeaderText="InventarioPorPieza" />
            <asp:BoundColumn DataField="SegundoConteo" HeaderText="SegundoConteo" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
