<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoSorterGalvarel" %>
<html>
<head><title>Monitoreo del sorter</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <input type="submit" value="Cerrar" id="cmdCerrar2" runat="server" />
    <input type="submit" value="Cerrar" id="cmdCerrar" runat="server" />
    <input type="submit" value="Cerrar embarque" id="cmdCerrarEmbarque" runat="server" />
</form>
</body>
</html>
