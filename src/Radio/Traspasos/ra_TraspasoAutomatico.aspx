<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_TraspasoAutomatico" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmError" runat="server" Title="Traspaso automático">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionPallet" runat="server" Title="Traspaso automático">
  <mobile:Panel id="PanelSeleccionPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloPallet" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPallet" runat="server" />
      <mobile:Label id="lblConfirmaPallet" runat="server" Text="Confirme el pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Command id="cmdAceptaInicio" runat="server" OnClick="cmdAceptaInicio_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacionConfirmacion" runat="server" Title="Traspaso automático">
  <mobile:Panel id="PanelUbicacionConfirmacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label2" runat="server" Text="Ubicación destino:" />
      <mobile:Label runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Label id="Label5" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma" runat="server" />
      <mobile:Command id="cmdAceptaConfirmacionFin" runat="server" OnClick="cmdAceptaConfirmacionFin_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaConfirmacionFin" runat="server" OnClick="cmdCancelaConfirmacionFin_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionFiltroUbicacion" runat="server" Title="Traspaso automático">
  <mobile:Panel id="PanelSeleccionFiltroUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblFiltroSector" runat="server" Text="Sector:" />
      <mobile:TextBox id="txtIDSector" runat="server" />
      <mobile:Label id="lblFiltroUbicacion" runat="server" Text="Ubicación destino:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionSector" runat="server" OnClick="cmdAceptaUbicacionSector_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionSector" runat="server" OnClick="cmdCancelaUbicacionSector_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server" Title="Traspaso automático">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmacionUbicacionInicio" runat="server" Title="Traspaso automático">
  <mobile:Panel id="PanelConfirmacionUbicacionInicio" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblUbicacionInicial" runat="server" Text="Ubicación origen:" />
      <mobile:Label runat="server" Text="Sector:" />
      <mobile:Label id="lblSector1" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo1" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblLado1" runat="server" />
      <mobile:Label runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY1" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion1" runat="server" />
      <mobile:Label id="lblTituloPosicion" runat="server" Text="Posición:" />
      <mobile:Label id="lblPosicion" runat="server" />
      <mobile:Label id="lblConfirmaInicial" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadInicial" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionIni" runat="server" OnClick="cmdAceptaUbicacionIni_Click" Text="Aceptar" />
      <mobile:Command id="cmdMenuInicio" runat="server" OnClick="cmdMenuInicio_Click" Text="Menú inicio" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Command id="cmdAceptaUbicacionInicio" runat="server" OnClick="cmdAceptaUbicacionInicio_Click" Text="Aceptar" />
  <mobile:Command id="cmdCancelaUbicacionInicio" runat="server" OnClick="cmdCancelaUbicacionInicio_Click" Text="Cancelar" />
</mobile:Form>
