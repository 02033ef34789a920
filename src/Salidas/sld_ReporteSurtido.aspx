<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ReporteSurtido" %>
<html>
<head><title>Reporte de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="history.back()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="history.back()" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    <input type="button" value="Imprimir" id="Button1" runat="server" onclick="window.print()" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="Label1" runat="server" Text="Reporte de surtido" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDTarea" HeaderText="IDTarea" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="IDUbicacionOrigen" HeaderText="IDUbicacionOrigen" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="NombreSector" />
            <asp:BoundColumn DataField="NombrePasillo" HeaderText="NombrePasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="NombreEstadoTarea" HeaderText="NombreEstadoTarea" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
