<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_PesoProducto" %>
<html>
<head><title>ent_PesoProducto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="Detalle" HeaderText="Detalle" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="chkSelecciona" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <asp:TextBox id="txtPeso" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdImprimir" id="cmdImprimir" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdIniciar" id="cmdIniciar" runat="server" />
    <asp:CheckBox id="chAceptarImprimir" runat="server" />
    <asp:TextBox id="txtPesoTotal" runat="server" />
    <input type="submit" value="cmdImprimir1" id="cmdImprimir1" runat="server" />
</form>
</body>
</html>
