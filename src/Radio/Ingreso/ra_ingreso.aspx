<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ingreso" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolDocumentoIngreso" runat="server">
  <mobile:Panel id="PanelSolDocumentoIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Documento de ingreso" />
      <mobile:TextBox id="txtIDDocumentoIngreso" runat="server" />
      <mobile:Command id="cmdAceptaDocumentoIngreso" runat="server" OnClick="cmdAceptaDocumentoIngreso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDocumentoIngreso" runat="server" OnClick="cmdCancelaDocumentoIngreso_Click" Text="Cancelar" />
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
<mobile:Form id="frmSeleccionaDocto" runat="server">
  <mobile:Panel id="PanelSeleccionaDocto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDetalleIngreso" runat="server">
  <mobile:Panel id="PanelDetalleIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDetalleIngreso" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDetalleIngreso_command" />
      <mobile:Command id="cmdCancelaDetalleIngreso" runat="server" OnClick="cmdCancelaDetalleIngreso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolDatos" runat="server">
  <mobile:Panel id="PanelSolDatos" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Lote proveedor:" />
      <mobile:TextBox id="txtLoteProveedor" runat="server" />
      <mobile:Label runat="server" Text="Lote fabricante:" />
      <mobile:TextBox id="txtLoteFabricante" runat="server" />
      <mobile:Label runat="server" Text="Ubicación" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Label runat="server" Text="Contenedor" />
      <mobile:TextBox id="txtIDContenedor" runat="server" />
      <mobile:Label runat="server" Text="Cantidad" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblLoteProveedor" runat="server" />
      <mobile:Label id="lblLoteFabricante" runat="server" />
      <mobile:Command id="cmdAceptaDatos" runat="server" OnClick="cmdAceptaDatos_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDatos" runat="server" OnClick="cmdCancelaDatos_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
