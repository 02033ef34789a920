<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_AndenPatio" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Label id="lblTituloMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaAndenPlacas" runat="server">
  <mobile:Panel id="PanelSolicitaAndenPlacas" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:TextBox id="txtAndenID" runat="server" />
      <mobile:Label runat="server" Text="Placas:" />
      <mobile:TextBox id="txtPlacas" runat="server" />
      <mobile:Command id="cmdAceptaAndenConfirma" runat="server" OnClick="cmdAceptaAndenConfirma_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAndenConfirma" runat="server" OnClick="cmdCancelaAndenConfirma_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaAndenLibera" runat="server" OnClick="cmdAceptaAndenLibera_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAndenLibera" runat="server" OnClick="cmdCancelaAndenLibera_Click" Text="Cancelar" />
      <mobile:Label id="lblTitulo" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Label id="lblTituloAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
