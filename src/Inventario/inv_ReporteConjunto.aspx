<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_ReporteConjunto" %>
<html>
<head><title>Reporte de pallets en inventario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /> <asp:Label id="lblTimeStamp" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Estado de inventario: <asp:TextBox id="txtIDEstadoInventario" runat="server" /> <asp:TextBox id="txtNombreEstadoInventario" runat="server" /><br />
    Lista de estados: <asp:TextBox id="txtListaEstadoInventario" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="NumeroConteo" HeaderText="NumeroConteo" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="NombreEstadoInventario" HeaderText="NombreEstadoInventario" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="IDUsuario1" HeaderText="IDUsuario1" />
            <asp:BoundColumn DataField="IDUsuario2" HeaderText="IDUsuario2" />
            <asp:BoundColumn DataField="IDUsuario3" HeaderText="IDUsuario3" />
            <asp:BoundColumn DataField="IDUsuario4" HeaderText="IDUsuario4" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
</form>
</body>
</html>
