<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConversionProducto" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSelProducto" runat="server">
  <mobile:Panel id="panelSelProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProducto" runat="server" Text="Producto" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelTipoConversion" runat="server">
  <mobile:Panel id="PanelTipoConversion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTipoConversion" runat="server" Text="Conversión de Producto" />
      <mobile:ObjectList id="olTipoConversion" runat="server" OnItemCommand="olTipoConversion_command" OnShowItemCommands="addCommandTipoConversion" AutoGenerateFields="False">
        <Field DataField="IDBodega" />
        <Field DataField="IDProductoDestino" />
        <Field DataField="IDCompania" />
        <Field DataField="IDProductoOrigen" />
        <Field DataField="Prioridad" />
        <Field DataField="FactorConversion" />
        <Field DataField="Cantidad" />
      </mobile:ObjectList>
      <mobile:Command id="cmdCancelarTipoConversion" runat="server" OnClick="cmdCancelarTipoConversion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelPermiso" runat="server">
  <mobile:Panel id="panelSelPermiso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblUsuario" runat="server" Text="Supervisor" />
      <mobile:TextBox id="txtUsuario" runat="server" />
      <mobile:Label id="lblContrasena" runat="server" Text="Password" />
      <mobile:TextBox id="txtContrasena" runat="server" Password="True" />
      <mobile:Command id="cmdAceptaPermiso" runat="server" OnClick="cmdAceptaPermiso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaPermiso" runat="server" OnClick="cmdCancelaPermiso_Click" Text="Cancelar" />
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
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
