<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_ProdSinCriterioSurtido" %>
<html>
<head><title>Productos sin criterio de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:TextBox id="txtConfirma" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoProducto" HeaderText="IDTipoProducto" SortExpression="IDTipoProducto" />
            <asp:BoundColumn DataField="IDLineaVenta" HeaderText="IDLineaVenta" SortExpression="IDLineaVenta" />
            <asp:BoundColumn DataField="IDDefinicionAlmacenaje" HeaderText="IDDefinicionAlmacenaje" SortExpression="IDDefinicionAlmacenaje" />
            <asp:HyperLinkColumn Text="Criterio surtido" DataNavigateUrlField="IDProducto" DataNavigateUrlFormatString="/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtidoA.aspx?IDProducto={0}" />
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="chkSelecciona" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
