<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Rep_InventarioSugerido" %>
<html>
<head><title>Inventario sugerido</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Tipo de promedio <asp:DropDownList id="cmbTipoPromedio" runat="server">
        <asp:ListItem Value="7">Semanal</asp:ListItem>
        <asp:ListItem Value="15">Quincenal</asp:ListItem>
        <asp:ListItem Value="30" Selected="True">Mensual</asp:ListItem>
        <asp:ListItem Value="60">Bimestral</asp:ListItem>
        <asp:ListItem Value="90">Trimestral</asp:ListItem>
    </asp:DropDownList>
    <asp:Button id="cmdAplicaFiltro" runat="server" Text="Aplicar filtro" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="Desplazamiento" HeaderText="Desplazamiento" SortExpression="Desplazamiento" />
            <asp:BoundColumn DataField="InventarioAlmGral" HeaderText="InventarioAlmGral" SortExpression="InventarioAlmGral" />
            <asp:BoundColumn DataField="InventarioEasy" HeaderText="InventarioEasy" SortExpression="InventarioEasy" />
            <asp:BoundColumn DataField="Sugerido" HeaderText="Sugerido" SortExpression="Sugerido" />
            <asp:TemplateColumn HeaderText="Cantidad"><ItemTemplate> <asp:TextBox id="txtCantidad" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Seleccionar"><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Button id="cmdGenerarSalida" runat="server" Text="Generar salida" />
    <input type="button" value="Imprimir" id="Button3" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
