<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_PasilloSurtido" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelSelecionCia" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmExisteProducto" runat="server">
  <mobile:Panel id="PanelExisteProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtProductoID" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDesc_SP" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
      <mobile:Command id="cmdBuscaProducto" runat="server" OnClick="cmdBuscaProducto_Click" Text="BuscaProducto" />
      <mobile:Command id="cmdVistaProducto" runat="server" OnClick="cmdVistaProducto_Click" Text="VistaProducto" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmBuscaProducto" runat="server">
  <mobile:Panel id="PanelBuscaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Nombre del producto:" />
      <mobile:TextBox id="txtNombreProducto" runat="server" />
      <mobile:Command id="cmdAceptaBuscaProducto" runat="server" OnClick="cmdAceptaBuscaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaBuscaProducto" runat="server" OnClick="cmdCancelaBuscaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProductoVista" runat="server">
  <mobile:Panel id="PanelSeleccionProductoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductosVista" runat="server" OnShowItemCommands="addCommandProductosVista" OnItemCommand="olProductosVista_command" />
      <mobile:Command id="cmdCancelaProductosVista" runat="server" OnClick="cmdCancelaProductosVista_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmPasilloSurtido" runat="server">
  <mobile:Panel id="PanelPasilloSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific13" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Mínimo:" />
      <mobile:TextBox id="txtMinimo" runat="server" />
      <mobile:Label runat="server" Text="Reordenar:" />
      <mobile:TextBox id="txtReordenar" runat="server" />
      <mobile:Label runat="server" Text="Prioridad:" />
      <mobile:TextBox id="txtPrioridad" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDescPS" runat="server" />
      <mobile:Label id="lblProductoIDPS" runat="server" />
      <mobile:Label id="lblProductoDescPS" runat="server" />
      <mobile:Command id="cmdAceptaPasilloSurtido" runat="server" OnClick="cmdAceptaPasilloSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaPasilloSurtido" runat="server" OnClick="cmdCancelaPasilloSurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConsultaProducto" runat="server">
  <mobile:Panel id="PanelConsultaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductos" runat="server" OnShowItemCommands="addCommandProductos" OnItemCommand="olProductos_command" />
      <mobile:Command id="cmdCancelaConsultaProducto" runat="server" OnClick="cmdCancelaConsultaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEliminaPasilloSurtido" runat="server">
  <mobile:Panel id="PanelEliminaPasilloSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDescE" runat="server" />
      <mobile:Label id="lblProductoIDE" runat="server" />
      <mobile:Label id="lblProductoDescE" runat="server" />
      <mobile:Label id="lblIDTipoReposicion" runat="server" />
      <mobile:Label id="lblTipoReposicion" runat="server" />
      <mobile:Label id="lblMinimo" runat="server" />
      <mobile:Label id="lblReordenar" runat="server" />
      <mobile:Label id="lblPrioridad" runat="server" />
      <mobile:Label id="lblDisponibleSurtido" runat="server" />
      <mobile:Command id="cmdAceptaEliminaPasilloSurtido" runat="server" OnClick="cmdAceptaEliminaPasilloSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEliminaPasilloSurtido" runat="server" OnClick="cmdCancelaEliminaPasilloSurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
