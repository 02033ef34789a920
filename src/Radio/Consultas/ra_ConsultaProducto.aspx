<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConsultaProducto" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConsultaInventarioBodega" runat="server">
  <mobile:Panel id="PanelConsultaInventarioBodega" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label runat="server" Text="Inventario total:" />
      <mobile:Label id="lblInventarioTotal" runat="server" />
      <mobile:Label runat="server" Text="Inventario asignado:" />
      <mobile:Label id="lblInventarioAsignado" runat="server" />
      <mobile:Label runat="server" Text="Inventario disponible:" />
      <mobile:Label id="lblInventarioDisponible" runat="server" />
      <mobile:Command id="cmdAceptar" runat="server" OnClick="cmdAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtProductoID" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
