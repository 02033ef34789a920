<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConsultaEstadoPallet" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<html>
<head runat="server"><title></title></head>
<body>
  <mobile:DeviceSpecific id="Devicespecific1" runat="server" />
  <mobile:Panel id="PanelSeleccionConjunto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server" />
  </mobile:Panel>
  <mobile:Panel id="PanelDatosPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server" />
  </mobile:Panel>
  <mobile:Panel id="PanelConjuntosContenedor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server" />
  </mobile:Panel>
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server" />
  </mobile:Panel>
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:StyleSheet id="StyleSheet1" runat="server" />
  </mobile:Panel>
</body>
</html>
