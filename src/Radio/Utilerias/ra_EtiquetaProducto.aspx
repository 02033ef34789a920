<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_EtiquetaProducto" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtProductoID" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
      <mobile:Command id="cmdBuscaProducto" runat="server" OnClick="cmdBuscaProducto_Click" Text="BuscaProducto" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEtiquetas" runat="server">
  <mobile:Panel id="PanelEtiquetas" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Número de etiquetas:" />
      <mobile:TextBox id="txtEtiquetas" runat="server" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetas" runat="server" OnClick="cmdAceptaEtiquetas_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetas" runat="server" OnClick="cmdCancelaEtiquetas_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmBuscaProducto" runat="server">
  <mobile:Panel id="PanelBuscaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Nombre del producto:" />
      <mobile:TextBox id="txtNombreProducto" runat="server" />
      <mobile:Command id="cmdAceptaBuscaProducto" runat="server" OnClick="cmdAceptaBuscaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaBuscaProducto" runat="server" OnClick="cmdCancelaBuscaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProductoVista" runat="server">
  <mobile:Panel id="PanelSeleccionProductoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific13" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductosVista" runat="server" OnShowItemCommands="addCommandProductosVista" OnItemCommand="olProductosVista_command" />
      <mobile:Command id="cmdCancelaProductosVista" runat="server" OnClick="cmdCancelaProductosVista_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
