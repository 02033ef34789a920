<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ArrastreManual" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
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
<mobile:Form id="frmSeleccionConjunto" runat="server">
  <mobile:Panel id="PanelSeleccionConjunto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloConjunto" runat="server" Text="Arrastre manual de pallet" />
      <mobile:Label id="lblConjunto" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloUbicacion" runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloUbicacionC" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicacion" runat="server" />
      <mobile:Label id="lblTituloArea" runat="server" Text="Área:" />
      <mobile:Label id="lblArea" runat="server" />
      <mobile:Label id="lblTituloSector" runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label id="lblTituloPasillo" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label id="lblTituloLado" runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label id="lblTituloXY" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label runat="server" Text="Nombre de la ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaConfirmaUbicacion" runat="server" OnClick="cmdAceptaConfirmaUbicacion_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
