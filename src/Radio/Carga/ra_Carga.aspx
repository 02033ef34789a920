<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Carga" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaAnden" runat="server">
  <mobile:Panel id="PanelSolicitaAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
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
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaM" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaM" runat="server" OnClick="cmdAceptaEtiquetaM_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaM" runat="server" OnClick="cmdCancelaEtiquetaM_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelOtra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmOtra" runat="server">
</mobile:Form>
<mobile:Form id="frmPwdSupervisor" runat="server">
  <mobile:Panel id="PanelPwdSupervisor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolCantidadProducto" runat="server">
  <mobile:Panel id="PanelSolCantidadProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblCantTot" runat="server" Text="Cantidad total:" />
      <mobile:Label id="lblCantTotDesc" runat="server" />
      <mobile:Command id="cmdAceptaCantidadProducto" runat="server" OnClick="cmdAceptaCantidadProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCantidadProducto" runat="server" OnClick="cmdCancelaCantidadProducto_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaCantidadConPeso" runat="server" OnClick="cmdAceptaCantidadConPeso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCantidadConPeso" runat="server" Text="Cancelar" />
      <mobile:Command id="cmdCierraCargaProducto" runat="server" OnClick="cmdCierraCargaProducto_Click" Text="CierraCargaProducto" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaCantidad" runat="server">
  <mobile:Panel id="PanelConfirmaCantidad" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Confirme la cantidad:" />
      <mobile:TextBox id="txtConfirmaCantidad" runat="server" />
      <mobile:Command id="cmdAceptaConfirmaCantidad" runat="server" OnClick="cmdAceptaConfirmaCantidad_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaConfirmaCantidad" runat="server" OnClick="cmdCancelaConfirmaCantidad_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaAjuste" runat="server">
  <mobile:Panel id="Panel1" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelConfirmaAjuste" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblPreguntaConfirmacion" runat="server" />
      <mobile:Command id="cmdAceptaAjuste" runat="server" OnClick="cmdAceptaAjuste_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAjuste" runat="server" OnClick="cmdCancelaAjuste_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmPswSupervisor" runat="server">
  <mobile:Panel id="PanelPswSupervisor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Supervisor:" />
      <mobile:TextBox id="txtIDUsuarioSup" runat="server" />
      <mobile:Label runat="server" Text="Password:" />
      <mobile:TextBox id="txtPasswordSup" runat="server" Password="True" />
      <mobile:Command id="cmdAceptarPsw" runat="server" OnClick="cmdAceptarPsw_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmValidaProducto" runat="server">
  <mobile:Panel id="PanelConfirmaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelValidaProducto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblValProdCod" runat="server" />
      <mobile:Label id="lblValProdDesc" runat="server" />
      <mobile:Label runat="server" Text="Confirme el producto:" />
      <mobile:TextBox id="txtValProducto" runat="server" />
      <mobile:Command id="cmdAceptaValProducto" runat="server" OnClick="cmdAceptaValProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaValProducto" runat="server" OnClick="cmdCancelaValProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaDocto" runat="server">
  <mobile:Panel id="PanelSeleccionaDocto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDoctos" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDoctos_command" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionCantidadDetalle" runat="server">
  <mobile:Panel id="SeleccionCantidadDetalle" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP3" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
