<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Arrastre" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionPallet" runat="server">
  <mobile:Panel id="PanelSeleccionPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloPallet" runat="server" Text="Arrastre automático de pallet" />
      <mobile:Label id="lblPallet" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Command id="cmdAceptaInicio" runat="server" OnClick="cmdAceptaInicio_Click" Text="Aceptar" />
      <mobile:Command id="cmdAgregarPallet" runat="server" OnClick="cmdAgregarPallet_Click" Text="Agregar pallet" />
      <mobile:Command id="cmdMenuInicio" runat="server" OnClick="cmdMenuInicio_Click" Text="Menú" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacion" runat="server">
  <mobile:Panel id="PanelUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloPalletUbicacion" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPalletUbicacion" runat="server" />
      <mobile:Label id="lblTituloSector" runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label id="lblTituloPasillo" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label id="lblTituloLado" runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label id="lblTituloXY" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label id="lblTituloNombreUbicacion" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionIni" runat="server" OnClick="cmdAceptaUbicacionIni_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionIni" runat="server" OnClick="cmdCancelaUbicacionIni_Click" Text="Cancelar" />
      <mobile:Command id="cmdVista" runat="server" OnClick="cmdVista_Click" Text="Pallets ubicados" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacionConfirmacion" runat="server">
  <mobile:Panel id="PanelUbicacionConfirmacion" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label2" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPalletConfirmacion" runat="server" />
      <mobile:Label id="Label5" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma" runat="server" />
      <mobile:Command id="cmdAceptaConfirmacionFin" runat="server" OnClick="cmdAceptaConfirmacionFin_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDetallePallets" runat="server">
  <mobile:Panel id="PanelDetallePallets" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloDetalle" runat="server" Text="Pallets ubicados" />
      <mobile:ObjectList id="olConjuntos" runat="server" OnItemCommand="olConjuntos_command" OnShowItemCommands="addCommand" />
      <mobile:Command id="cmdCancelarTipoSalida" runat="server" OnClick="cmdCancelarTipoSalida_Click" Text="Regresar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
  </ContentTemplate></Choice></mobile:DeviceSpecific>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
