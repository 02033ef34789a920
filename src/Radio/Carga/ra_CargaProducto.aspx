<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_CargaProducto" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolicitaAnden" runat="server">
  <mobile:Panel id="PanelSolicitaAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblPlacasID" runat="server" Text="Placas:" />
      <mobile:TextBox id="txtPlacasID" runat="server" />
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:TextBox id="txtAndenID" runat="server" />
      <mobile:Command id="cmdAceptaAnden" runat="server" OnClick="cmdAceptaAnden_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAnden" runat="server" OnClick="cmdCancelaAnden_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolEtiquetaMaestra" runat="server">
  <mobile:Panel id="PanelSolEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaM" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaM" runat="server" OnClick="cmdAceptaEtiquetaM_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaM" runat="server" OnClick="cmdCancelaEtiquetaM_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelOtra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolCantidadProducto" runat="server">
  <mobile:Panel id="PanelSolCantidadProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label id="lblCantTot" runat="server" />
      <mobile:Label id="lblCantTotDesc" runat="server" />
      <mobile:Command id="cmdAceptaCantidadProducto" runat="server" OnClick="cmdAceptaCantidadProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCantidadProducto" runat="server" OnClick="cmdCancelaCantidadProducto_Click" Text="Cancelar" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmOtra" runat="server">
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmPswSupervisor" runat="server">
  <mobile:Panel id="PanelPswSupervisor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaDocto" runat="server">
  <mobile:Panel id="PanelSeleccionaDocto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaCantidad" runat="server">
  <mobile:Panel id="PanelConfirmaCantidad" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmValidaProducto" runat="server">
  <mobile:Panel id="PanelValidaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaAjuste" runat="server">
  <mobile:Panel id="PanelConfirmaAjuste" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaProducto" runat="server">
  <mobile:Panel id="PanelSolicitaProducto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCantidadProducto" runat="server" OnClick="cmdCantidadProducto_Click" Text="Cantidad" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
