<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ArrastreManualPS" %>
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
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloConjunto" runat="server" Text="Arrastre manual de pallet" />
      <mobile:Label id="lblConjunto" runat="server" Text="Pallet o contenedor:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdAgregarPallet" runat="server" OnClick="cmdAgregarPallet_Click" Text="Agregar pallet" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloPallet" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPallet" runat="server" />
      <mobile:Label id="lblTituloUbicacion" runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
      <mobile:Command id="cmdVista" runat="server" OnClick="cmdVista_Click" Text="Pallets ubicados" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDetallePallets" runat="server">
  <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
  </ContentTemplate></Choice></mobile:DeviceSpecific>
  <mobile:Panel id="PanelDetallePallets" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloDetalle" runat="server" Text="Pallets ubicados" />
      <mobile:ObjectList id="olConjuntos" runat="server" OnItemCommand="olConjuntos_command" OnShowItemCommands="addCommand" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacionPS" runat="server">
  <mobile:Panel id="PanelConfirmaUbicacionPS" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloPS" runat="server" Text="Pasillo de surtido" />
      <mobile:Label id="lblTituloAreaPS" runat="server" Text="Área:" />
      <mobile:Label id="lblAreaPS" runat="server" />
      <mobile:Label id="lblTituloSectorPS" runat="server" Text="Sector:" />
      <mobile:Label id="lblSectorPS" runat="server" />
      <mobile:Label id="lblTituloPasilloPS" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasilloPS" runat="server" />
      <mobile:Label id="lblTituloLadoPS" runat="server" Text="Lado:" />
      <mobile:Label id="lblLadoPS" runat="server" />
      <mobile:Label id="lblTituloXYPS" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXYPS" runat="server" />
      <mobile:Label runat="server" Text="Nombre de la ubicación:" />
      <mobile:Label id="lblNombreUbicacionPS" runat="server" />
      <mobile:Label id="lblTituloUbicacionPS" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtIDUbicacionPS" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionPS" runat="server" OnClick="cmdAceptaUbicacionPS_Click" Text="Aceptar" />
      <mobile:Command id="cmdOtraUbicacion" runat="server" OnClick="cmdOtraUbicacion_Click" Text="Otra ubicación" />
      <mobile:Command id="cmdCancelaUbicacionPS" runat="server" OnClick="cmdCancelaUbicacionPS_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaUbicacion" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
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
<mobile:Form id="frmCapacidadUbicacion" runat="server">
  <mobile:Panel id="Panel1" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP3" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelCapacidadUbicacion" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloCapacidad" runat="server" Text="Pallet ubicado. Capacidad disponible de la ubicación:" />
      <mobile:Label id="lblCapacidadDisponible" runat="server" />
      <mobile:Command id="cmdAceptarCapacidadUbicacion" runat="server" OnClick="cmdAceptarCapacidadUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelarTipoSalida" runat="server" OnClick="cmdCancelarTipoSalida_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
