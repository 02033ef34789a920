<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_DiferenciasAsignado" %>
<html>
<head><title>Diferencias de asignado</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" SortExpression="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="CantidadAsignado" HeaderText="CantidadAsignado" SortExpression="CantidadAsignado" />
            <asp:BoundColumn DataField="CantidadDetalleSalida" HeaderText="CantidadDetalleSalida" SortExpression="CantidadDetalleSalida" />
            <asp:BoundColumn DataField="Diferencia" HeaderText="Diferencia" SortExpression="Diferencia" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
