<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ReporteArmado" %>
<html>
<head><title>Reporte de armado de embarque</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Estado del embarque <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    Nombre del estado del embarque <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
</form>
</body>
</html>
