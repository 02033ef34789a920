<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_PesoProducto" %>
<html>
<head><title>Peso de productos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    <asp:CheckBox id="chAceptarImprimir" runat="server" Text="Imprimir al aceptar" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Iniciar" id="cmdIniciar" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_PesoProducto.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="Detalle" HeaderText="Detalle" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="chkSelecciona" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    Peso total <asp:TextBox id="txtPesoTotal" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
