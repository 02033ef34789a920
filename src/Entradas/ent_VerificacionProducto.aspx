<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_VerificacionProducto" %>
<html>
<head><title>ent_VerificacionProducto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="Partida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Calidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="Destino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="Nombre Destino" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="Lote Interno" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="Lote Proveedor" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="Cajas" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="Unidades x Caja" />
            <asp:BoundColumn DataField="IDUnidadMedida" HeaderText="Unidad" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="Lote Fabricante" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="Caducidad" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="Contenedor" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="Ubicacion" />
            <asp:BoundColumn DataField="FacturaOriginal" HeaderText="Factura" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
            <asp:BoundColumn DataField="Nota1" HeaderText="Nota 1" />
            <asp:BoundColumn DataField="Nota2" HeaderText="Nota 2" />
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdConjunto" id="cmdConjunto" runat="server" />
    <input type="submit" value="cmdDocumentoReferencia" id="cmdDocumentoReferencia" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <input type="submit" value="cmdUbicacion" id="cmdUbicacion" runat="server" />
    <input type="submit" value="cmdLoteInterno" id="cmdLoteInterno" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtTotalCantidad" runat="server" />
    <asp:TextBox id="txtPreverificacion" runat="server" />
    <asp:Label id="lblVerificacion" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="submit" value="cmdDestino" id="cmdDestino" runat="server" />
    <input type="submit" value="cmdVerifica" id="cmdVerifica" runat="server" />
    <input type="submit" value="cmdCancela" id="cmdCancela" runat="server" />
</form>
</body>
</html>
