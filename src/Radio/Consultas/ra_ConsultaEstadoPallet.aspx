<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConsultaEstadoPallet" %>
<html>
<head runat="server"><title></title></head>
<body>
  <asp:DeviceSpecific id="Devicespecific1" runat="server" />
  <asp:Panel id="PanelSeleccionConjunto" runat="server">
    <asp:DeviceSpecific id="Devicespecific2" runat="server" />
  </asp:Panel>
  <asp:Panel id="PanelDatosPallet" runat="server">
    <asp:DeviceSpecific id="Devicespecific3" runat="server" />
  </asp:Panel>
  <asp:Panel id="PanelConjuntosContenedor" runat="server">
    <asp:DeviceSpecific id="Devicespecific4" runat="server" />
  </asp:Panel>
  <asp:Panel id="PanelError" runat="server">
    <asp:DeviceSpecific id="Devicespecific5" runat="server" />
  </asp:Panel>
  <asp:Panel id="PanelNoAcceso" runat="server">
    <asp:StyleSheet id="StyleSheet1" runat="server" />
  </asp:Panel>
</body>
</html>
