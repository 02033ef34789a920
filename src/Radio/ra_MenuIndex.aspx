<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_MenuIndex" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmMenuPrincipal" runat="server">
  <mobile:Panel id="PanelPrincipal" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuPrincipal" runat="server" OnItemCommand="lstMenuPrincipal_Click" />
      <mobile:Label id="lblNombreMenu" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuPrincipal" runat="server" />
      <mobile:Command id="cmdAceptaOpcionMain" runat="server" OnClick="cmdAceptaOpcionMain_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionMain" runat="server" OnClick="cmdCancelaOpcionMain_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="Form1" runat="server">
</mobile:Form>
