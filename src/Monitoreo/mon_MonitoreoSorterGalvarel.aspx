<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoSorterGalvarel" %>
<html>
<head><title>mon_MonitoreoSorterGalvarel</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <input type="submit" value="cmdCerrar2" id="cmdCerrar2" runat="server" />
    <input type="submit" value="cmdCerrar" id="cmdCerrar" runat="server" />
    <input type="submit" value="cmdCerrarEmbarque" id="cmdCerrarEmbarque" runat="server" />
</form>
</body>
</html>
