<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_SalidaDetInventario" %>
<html>
<head><title>Inventario disponible</title></head>
<body>
<form id="Form1" runat="server">
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" /> <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" />
    Producto <asp:TextBox id="txtProductoID" runat="server" /> <asp:TextBox id="txtProductoDesc" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:TemplateColumn HeaderText="Cantidad">
                <ItemTemplate> <asp:TextBox id="txtCantidad" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="window.close()" />
</form>
</body>
</html>
