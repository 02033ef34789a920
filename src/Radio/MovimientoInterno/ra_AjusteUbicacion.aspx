<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_AjusteUbicacion" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSelUbicacion" runat="server" Title="Ajuste a ubicación">
  <mobile:Panel id="panelSelUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblUbicacion" runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelClaseMotivoAjuste" runat="server" Title="Ajuste a ubicación">
  <mobile:Panel id="PanelSelClaseMotivoAjuste" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblClaseMotivoAjuste" runat="server" Text="Clase de motivo de ajuste:" />
      <mobile:ObjectList id="olClaseMotivoAjuste" runat="server" OnShowItemCommands="addCommandClase" OnItemCommand="olClaseMotivoAjuste_command" AutoGenerateFields="False">
        <Field DataField="Nombre" />
        <Field DataField="IDClaseMotivoAjuste" />
        <Field DataField="IDTipoAjuste" />
      </mobile:ObjectList>
      <mobile:Command id="cmdCancelarClaseMotivoAjuste" runat="server" OnClick="cmdCancelarClaseMotivoAjuste_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelMotivoAjuste" runat="server" Title="Ajuste a ubicación">
  <mobile:Panel id="PanelMotivoAjuste" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMotivoAjuste" runat="server" Text="Motivo de ajuste:" />
      <mobile:ObjectList id="olMotivoAjuste" runat="server" OnShowItemCommands="addCommandMotivo" OnItemCommand="olMotivoAjuste_command" AutoGenerateFields="False">
        <Field DataField="Nombre" />
        <Field DataField="IDMotivoAjuste" />
      </mobile:ObjectList>
      <mobile:Command id="cmdCancelarMotivoAjuste" runat="server" OnClick="cmdCancelarMotivoAjuste_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelProducto" runat="server" Title="Ajuste a ubicación">
  <mobile:Panel id="panelSelProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProducto" runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblObservacion" runat="server" Text="Observación:" />
      <mobile:TextBox id="txtObservacion" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server" Title="Ajuste a ubicación">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server" Title="Ajuste a ubicación">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
