<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Index2" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolDatos" runat="server">
  <mobile:Panel id="PanelSolDatos" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Usuario:" />
      <mobile:TextBox id="txtIDUsuario" runat="server" />
      <mobile:Label runat="server" Text="Password:" />
      <mobile:TextBox id="txtPassword" runat="server" Password="True" />
      <mobile:Command id="cmdAceptaDatos" runat="server" OnClick="cmdAceptaDatos_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
