<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_DetalleProducto" %>
<html>
<head><title>Detalle de productos de la ubicación en inventario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /><br />
    <asp:TextBox id="txtUrl" runat="server" Visible="False" />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Estado de inventario: <asp:TextBox id="txtIDEstadoInventario" runat="server" /> <asp:TextBox id="txtNombreEstadoInventario" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Uso de ubicación: <asp:TextBox id="txtIDUsoUbicacion" runat="server" /> <asp:TextBox id="txtNombreUsoUbicacion" runat="server" /><br />
    Tipo de ubicación: <asp:TextBox id="txtIDTipoUbicacion" runat="server" /> <asp:TextBox id="txtNombreTipoUbicacion" runat="server" /><br />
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
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="CantidadCC" HeaderText="CantidadCC" />
            <asp:BoundColumn DataField="CantidadSis" HeaderText="CantidadSis" />
            <asp:BoundColumn DataField="Diferencia" HeaderText="Diferencia" />
            <asp:BoundColumn HeaderText="TipoAccion" Visible="False" />
            <asp:BoundColumn HeaderText="Accion" />
            <asp:BoundColumn DataField="NombreEstadoInventario" HeaderText="NombreEstadoInventario" SortExpression="IDEstadoInventario" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
