<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_DesAsociaContenedor" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionContenedor" runat="server">
  <mobile:Panel id="PanelSeleccionContenedor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionConjunto" runat="server">
  <mobile:Panel id="PanelSeleccionConjunto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVerDetalle" runat="server">
  <mobile:Panel id="PanelVerDetalle" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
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
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
