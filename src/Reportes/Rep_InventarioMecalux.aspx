<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Rep_InventarioMecalux" %>
<html>
<head><title>Inventario Mecalux</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Button id="cmdAplicaFiltro" runat="server" Text="Aplicar filtro" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="idproducto" HeaderText="idproducto" SortExpression="idproducto" />
            <asp:BoundColumn DataField="idubicacion" HeaderText="idubicacion" SortExpression="idubicacion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="idestadocalidad" HeaderText="idestadocalidad" SortExpression="idestadocalidad" />
            <asp:TemplateColumn HeaderText="Seleccionar"><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Button id="btnAceptar" runat="server" Text="Aceptar" />
    <input type="button" value="Imprimir" id="Button3" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
