<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_SalidaPalletXDestino" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSelContenedor" runat="server">
  <mobile:Panel id="PanelSelContenedor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Contenedor:" />
      <mobile:TextBox id="txtIDContenedor" runat="server" />
      <mobile:Command id="cmdAceptaContenedor" runat="server" OnClick="cmdAceptaContenedor_Click" Text="Aceptar" />
      <mobile:Command id="cmdCerrarDocumento" runat="server" OnClick="cmdCerrarDocumento_Click" Text="Cerrar Documento" />
      <mobile:Command id="cmdCancelaContenedor" runat="server" OnClick="cmdCancelaContenedor_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelTipoSalida" runat="server">
  <mobile:Panel id="PanelSelTipoSalida" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olTipoSalida" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olTipoSalida_command" />
      <mobile:Command id="cmdCancelarTipoSalida" runat="server" OnClick="cmdCancelarTipoSalida_Click" Text="Cancelar" />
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
