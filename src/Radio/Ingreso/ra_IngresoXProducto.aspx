<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_IngresoXProducto" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolAnden" runat="server">
  <mobile:Panel id="PanelSolAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label15" runat="server" Text="Recepción por producto" />
      <mobile:Label id="Label8" runat="server" Text="Andén o folio de preingreso" />
      <mobile:Label id="Label16" runat="server" />
      <mobile:TextBox id="txtIDAnden" runat="server" />
      <mobile:Command id="cmdAceptaPreingreso" runat="server" OnClick="cmdAceptaPreingreso_Click" Text="Preingreso" />
      <mobile:Command id="cmdAceptaAnden" runat="server" OnClick="cmdAceptaAnden_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAnden" runat="server" OnClick="cmdCancelaAnden_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolProducto" runat="server">
  <mobile:Panel id="PanelSolProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMuestraProducto" runat="server">
  <mobile:Panel id="PanelMuestraProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDetalleIngreso" runat="server" OnItemCommand="olDetalleIngreso_command" OnShowItemCommands="addCommand" />
      <mobile:Command id="cmdCancelaSeleccionaProducto" runat="server" OnClick="cmdCancelaSeleccionaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolDatos" runat="server">
  <mobile:Panel id="panelSolDatos" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label1" runat="server" Text="Documento" />
      <mobile:Label id="lblIDDocumentoIngreso" runat="server" />
      <mobile:Label id="Label2" runat="server" Text="Producto" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Label id="lblarmado" runat="server" />
      <mobile:Label id="lblarmadoid" runat="server" />
      <mobile:Label id="Label6" runat="server" Text="Cajas por pallet" />
      <mobile:Label id="lblCajaXConjunto" runat="server" />
      <mobile:Label id="Label9" runat="server" Text="Unidades por caja" />
      <mobile:Label id="lblUnidadXCaja" runat="server" />
      <mobile:Label id="Label13" runat="server" Text="Cajas por cama" />
      <mobile:Label id="lblCamaConjunto" runat="server" />
      <mobile:Label id="Label3" runat="server" Text="Cantidad pedida" />
      <mobile:Label id="lblCantidadPedida" runat="server" />
      <mobile:Label id="Label4" runat="server" Text="Cantidad recibida" />
      <mobile:Label id="lblCantidadRecibida" runat="server" />
      <mobile:Label id="lblPesoContenedor" runat="server" />
      <mobile:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
      <mobile:TextBox id="txtLoteFabricante" runat="server" />
      <mobile:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
      <mobile:TextBox id="txtLoteProveedor" runat="server" />
      <mobile:Label id="lblFechaCaducidad" runat="server" Text="Fecha de caducidad" />
      <mobile:TextBox id="txtFechaCaducidad" runat="server" />
      <mobile:Label runat="server" Text="Cantidad" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblUnidad" runat="server" />
      <mobile:Command id="cmdAceptaDatos" runat="server" OnClick="cmdAceptaDatos_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDatos" runat="server" OnClick="cmdCancelaDatos_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmAutorizacion" runat="server">
  <mobile:Panel id="panelAutorizacion" runat="server">
    <mobile:DeviceSpecific id="DevicespecificAut" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Usuario" />
      <mobile:TextBox id="txtIDUsuario" runat="server" />
      <mobile:Label id="Label7" runat="server" Text="Contraseña" />
      <mobile:TextBox id="txtContrasena" runat="server" Password="True" />
      <mobile:Command id="cmdAceptaUsuario" runat="server" OnClick="cmdAceptaUsuario_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUsuario" runat="server" OnClick="cmdCancelaUsuario_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label5" runat="server" Text="Recepción por producto" />
      <mobile:Label id="Label12" runat="server" />
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloAcceso" runat="server" />
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Label id="Label11" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
