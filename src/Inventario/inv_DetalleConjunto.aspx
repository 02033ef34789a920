<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_DetalleConjunto" %>
<html>
<head><title>Detalle de pallets de la ubicación en inventario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Estado de inventario: <asp:TextBox id="txtIDEstadoInventario" runat="server" /> <asp:TextBox id="txtNombreEstadoInventario" runat="server" /><br />
    Lista de estados: <asp:TextBox id="txtListaEstadoInventario" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Nave: <asp:TextBox id="txtIDNave" runat="server" />
    Área: <asp:TextBox id="txtIDArea" runat="server" />
    Sector: <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado: <asp:TextBox id="txtIDLado" runat="server" /><br />
    Posición X: <asp:TextBox id="txtPosX" runat="server" />
    Posición Y: <asp:TextBox id="txtPosY" runat="server" />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" /><br />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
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
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Reporte" id="cmdReporte" runat="server" onclick="window.open('inv_ReporteConjunto.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDEstadoInventario=' + document.Form1.txtIDEstadoInventario.value + '&IDUbicacion=' + document.Form1.txtIDUbicacion.value, 'Reporte', 'width=800,height=600,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
