<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_CargaEmbarque" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSelDestino" runat="server">
  <mobile:Panel id="PanelSelDestino" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Destino:" />
      <mobile:TextBox id="txtIDDestino" runat="server" />
      <mobile:Command id="cmdAceptaDestino" runat="server" OnClick="cmdAceptaDestino_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDestino" runat="server" OnClick="cmdCancelaDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelEtiquetaMaestra" runat="server">
  <mobile:Panel id="panelSelEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Destino:" />
      <mobile:Label id="lblNombreDestino" runat="server" />
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:Label id="lblEtiquetaMaestra" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblIDPasillo" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblIDLado" runat="server" />
      <mobile:Label runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label runat="server" Text="Confirme la etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaMaestra" runat="server" />
      <mobile:Command id="cmdAceptaEtiqueta" runat="server" OnClick="cmdAceptaEtiqueta_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiqueta" runat="server" OnClick="cmdCancelaEtiqueta_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
