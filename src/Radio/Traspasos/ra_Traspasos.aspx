<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Traspasos" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionaPallet" runat="server" Title="Traspaso interno">
  <mobile:Panel id="PanelSeleccionaPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConjunto" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtConjuntoID" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdAgregarConjunto" runat="server" OnClick="cmdAgregarConjunto_Click" Text="Agregar" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDetallePallets" runat="server" Title="Traspaso interno">
  <mobile:Panel id="PanelDetallePallets" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblDetallePallets" runat="server" Text="Pallets traspasados:" />
      <mobile:ObjectList id="olConjuntos" runat="server" OnItemCommand="olConjuntos_command" OnShowItemCommands="addCommand" />
      <mobile:Command id="cmdCancelarTipoSalida" runat="server" OnClick="cmdCancelarTipoSalida_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmOtra" runat="server" Title="Traspaso interno">
  <mobile:Panel id="PanelfrmOtra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblOtra" runat="server" Text="¿Desea realizar otro traspaso?" />
      <mobile:Link id="lnkOtra" runat="server" NavigateUrl="#frmRewind" Text="Sí" />
      <mobile:Link id="lnkSalida" runat="server" NavigateUrl="#frmSalida" Text="No" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server" Title="Traspaso interno">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSalida" runat="server" Title="Traspaso interno">
</mobile:Form>
<mobile:Form id="frmRewind" runat="server" Title="Traspaso interno">
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server" Title="Traspaso interno">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaUbicacion" runat="server" Title="Traspaso interno">
  <mobile:Panel id="PanelSeleccionaUbicacion" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblPallet" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPalletVal" runat="server" />
      <mobile:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor:" />
      <mobile:TextBox id="txtLoteProveedor" runat="server" />
      <mobile:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante:" />
      <mobile:TextBox id="txtLoteFabricante" runat="server" />
      <mobile:Label id="lblObservacion" runat="server" Text="Observación:" />
      <mobile:TextBox id="txtObservacion" runat="server" />
      <mobile:Label id="lblUbicacion" runat="server" Text="Ubicación destino:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
      <mobile:Command id="cmdVista" runat="server" OnClick="cmdVista_Click" Text="Vista" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
