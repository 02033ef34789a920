<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_SurtidoAjuste" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmConsultaProducto" runat="server">
  <mobile:Panel id="PanelConsultaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductos" runat="server" OnItemCommand="olProductos_command" OnShowItemCommands="addCommand" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConsultaConjunto" runat="server">
  <mobile:Panel id="PanelConsultaTarima" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olConjuntos" runat="server" OnItemCommand="olConjuntos_command" OnShowItemCommands="addCommandRegistro" />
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
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptar" runat="server" OnClick="cmdAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmRegistraSurtido" runat="server">
  <mobile:Panel id="PanelRegistraSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblPallet" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label runat="server" Text="Cantidad del pallet:" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Command id="cmdAceptaSurtido" runat="server" OnClick="cmdAceptaSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtido" runat="server" OnClick="cmdCancelaSurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific17" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
