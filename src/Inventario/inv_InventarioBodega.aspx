<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_InventarioBodega" %>
<html>
<head><title>Existencias por bodega y producto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto', 'width=600,height=500,scrollbars=yes')" />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    <input type="button" value="..." id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'TipoContenedor', 'width=600,height=500,scrollbars=yes')" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    <input type="button" value="..." id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'EstadoCalidad', 'width=600,height=500,scrollbars=yes')" />
    Lote interno <asp:TextBox id="txtLoteInterno" runat="server" />
    <input type="button" value="..." id="cmdLoteInterno" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="NombreB" HeaderText="NombreB" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreP" HeaderText="NombreP" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTC" HeaderText="NombreTC" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEC" HeaderText="NombreEC" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:BoundColumn DataField="Asignado" HeaderText="Asignado" />
            <asp:BoundColumn DataField="Disponible" HeaderText="Disponible" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="history.back()" />
</form>
</body>
</html>
