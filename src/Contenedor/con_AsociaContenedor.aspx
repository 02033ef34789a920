<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.con_AsociaContenedor" %>
<html>
<head><title>Asociar pallets a contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Conjunto <asp:TextBox id="txtIDConjunto" runat="server" />
    Documento ingreso <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Documento referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto <asp:TextBox id="txtNombreProducto" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Lote interno <asp:TextBox id="txtLoteInterno" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdConjunto" runat="server" />
    <input type="button" value="..." id="cmdDocumentoReferencia" runat="server" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Asociar" id="cmdAsociar" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    <input type="button" value="..." id="cmdContenedor" runat="server" />
    Conjunto asociar <asp:TextBox id="txtIDConjuntoAsociar" runat="server" />
    <input type="button" value="..." id="cmdLoteInterno" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDContenedor" HeaderText="IDContenedor" SortExpression="IDContenedor" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" SortExpression="LoteInterno" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:TemplateColumn HeaderText="Asociar">
                <ItemTemplate> <asp:CheckBox id="chkSel" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
