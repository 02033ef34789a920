<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Armado" %>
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
      <mobile:Command id="cmdVistaProducto" runat="server" OnClick="cmdVistaProducto_Click" Text="VistaProducto" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmArmado" runat="server">
  <mobile:Panel id="PanelArmado" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cajas por pallet:" />
      <mobile:TextBox id="txtCajaxPallet" runat="server" />
      <mobile:Label runat="server" Text="Unidades por caja:" />
      <mobile:TextBox id="txtUnidadxCaja" runat="server" />
      <mobile:Label runat="server" Text="Camas por pallet:" />
      <mobile:TextBox id="txtCamaPallet" runat="server" />
      <mobile:Label id="lblProductoIDA" runat="server" />
      <mobile:Label id="lblProductoDescA" runat="server" />
      <mobile:Command id="cmdAceptaArmado" runat="server" OnClick="cmdAceptaArmado_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaArmado" runat="server" OnClick="cmdCancelaArmado_Click" Text="Cancelar" />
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
<mobile:Form id="frmSeleccionArmadoVista" runat="server">
  <mobile:Panel id="PanelSeleccionArmadoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olArmados" runat="server" OnShowItemCommands="addCommandArmados" OnItemCommand="olArmados_command" />
      <mobile:Command id="cmdCancelaConsultaArmado" runat="server" OnClick="cmdCancelaConsultaArmado_Click" Text="Cancelar" />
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
<mobile:Form id="frmEliminaArmado" runat="server">
  <mobile:Panel id="PanelEliminaArmado" runat="server">
    <mobile:DeviceSpecific id="Devicespecific" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProductoIDE" runat="server" />
      <mobile:Label id="lblProductoDescE" runat="server" />
      <mobile:Label id="lblIDArmado" runat="server" />
      <mobile:Label id="lblCajaxPallet" runat="server" />
      <mobile:Label id="lblUnidadxCaja" runat="server" />
      <mobile:Label id="lblCamaPallet" runat="server" />
      <mobile:Command id="cmdAceptaEliminaArmado" runat="server" OnClick="cmdAceptaEliminaArmado_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEliminaArmado" runat="server" OnClick="cmdCancelaEliminaArmado_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmAvisoElimina" runat="server">
  <mobile:Panel id="PanelAvisoElimina" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProductoIDAE" runat="server" />
      <mobile:Label id="lblProductoDescAE" runat="server" />
      <mobile:Label id="lblIDArmadoAE" runat="server" />
      <mobile:Label id="lblCajaxPalletAE" runat="server" />
      <mobile:Label id="lblUnidadxCajaAE" runat="server" />
      <mobile:Label id="lblCamaPalletAE" runat="server" />
      <mobile:Label id="lblAvisoAE" runat="server" />
      <mobile:Command id="cmdAceptaAvisoElimina" runat="server" OnClick="cmdAceptaAvisoElimina_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAvisoElimina" runat="server" OnClick="cmdCancelaAvisoElimina_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionOrigen" runat="server">
  <mobile:Panel id="PanelSeleccionOrigen" runat="server">
    <mobile:DeviceSpecific id="Devicespecific15" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Origen:" />
      <mobile:TextBox id="txtOrigenID" runat="server" />
      <mobile:Label id="lblIDArmadoAOO" runat="server" />
      <mobile:Label id="lblProductoIDAOO" runat="server" />
      <mobile:Label id="lblProductoDescAOO" runat="server" />
      <mobile:Label id="lblCajaxPalletAOO" runat="server" />
      <mobile:Label id="lblUnidadxCajaAOO" runat="server" />
      <mobile:Label id="lblCamaPalletAOO" runat="server" />
      <mobile:Command id="cmdAceptaOrigen" runat="server" OnClick="cmdAceptaOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOrigen" runat="server" OnClick="cmdCancelaOrigen_Click" Text="Cancelar" />
      <mobile:Command id="cmdBuscaOrigen" runat="server" OnClick="cmdBuscaOrigen_Click" Text="BuscaOrigen" />
      <mobile:Command id="cmdVistaArmadoOrigen" runat="server" OnClick="cmdVistaArmadoOrigen_Click" Text="VistaArmadoOrigen" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmBuscaOrigen" runat="server">
  <mobile:Panel id="PanelBuscaOrigen" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Nombre del origen:" />
      <mobile:TextBox id="txtNombreOrigen" runat="server" />
      <mobile:Command id="cmdAceptaBuscaOrigen" runat="server" OnClick="cmdAceptaBuscaOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaBuscaOrigen" runat="server" OnClick="cmdCancelaBuscaOrigen_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionOrigenVista" runat="server">
  <mobile:Panel id="PanelSeleccionOrigenVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olOrigenesVista" runat="server" OnShowItemCommands="addCommandOrigenesVista" OnItemCommand="olOrigenesVista_command" />
      <mobile:Command id="cmdCancelaOrigenesVista" runat="server" OnClick="cmdCancelaOrigenesVista_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmArmadoOrigen" runat="server">
  <mobile:Panel id="PanelArmadoOrigen" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProductoIDAO" runat="server" />
      <mobile:Label id="lblProductoDescAO" runat="server" />
      <mobile:Label id="lblIDArmadoAO" runat="server" />
      <mobile:Label id="lblCajaxPalletAO" runat="server" />
      <mobile:Label id="lblUnidadxCajaAO" runat="server" />
      <mobile:Label id="lblCamaPalletAO" runat="server" />
      <mobile:Label id="lblOrigenID" runat="server" />
      <mobile:Label id="lblOrigenDesc" runat="server" />
      <mobile:Command id="cmdAceptaArmadoOrigen" runat="server" OnClick="cmdAceptaArmadoOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaArmadoOrigen" runat="server" OnClick="cmdCancelaArmadoOrigen_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionArmadoOrigenVista" runat="server">
  <mobile:Panel id="PanelSeleccionArmadoOrigenVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olArmadoOrigenVista" runat="server" OnShowItemCommands="addCommandArmadoOrigenVista" OnItemCommand="olArmadoOrigenVista_command" />
      <mobile:Command id="cmdCancelaArmadoOrigenVista" runat="server" OnClick="cmdCancelaArmadoOrigenVista_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
