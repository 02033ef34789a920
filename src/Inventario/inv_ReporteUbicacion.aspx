<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_ReporteUbicacion" %>
<html>
<head><title>Reporte de ubicaciones en inventario</title></head>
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
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" />
            <asp:BoundColumn DataField="NombreNave" HeaderText="NombreNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" />
            <asp:BoundColumn DataField="NombreArea" HeaderText="NombreArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="NombreSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="NombreBloqueo" HeaderText="NombreBloqueo" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="NombreUso" HeaderText="NombreUso" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="IDUsuario1" HeaderText="IDUsuario1" />
            <asp:BoundColumn DataField="IDUsuario2" HeaderText="IDUsuario2" />
            <asp:BoundColumn DataField="IDUsuario3" HeaderText="IDUsuario3" />
            <asp:BoundColumn DataField="IDUsuario4" HeaderText="IDUsuario4" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
</form>
</body>
</html>
