<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_AsociaContenedorXDestino" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSelUbicacionOrigen" runat="server">
  <mobile:Panel id="PanelSelUbicacionOrigen" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloUbicacionOrigen" runat="server" Text="Contenerizar por destino" />
      <mobile:Label id="lblUbicacionOrigen" runat="server" Text="Ubicación origen:" />
      <mobile:TextBox id="txtIDUbicacionOrigen" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionOrigen" runat="server" OnClick="cmdAceptaUbicacionOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionOrigen" runat="server" OnClick="cmdCancelaUbicacionOrigen_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelProducto" runat="server">
  <mobile:Panel id="panelSelProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProducto" runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelDestino" runat="server">
  <mobile:Panel id="PanelSelDestino" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloDestino" runat="server" Text="Destinos del producto" />
      <mobile:ObjectList id="olDestinos" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDestinos_command" AutoGenerateFields="False">
        <Field DataField="NombreDestino" />
        <Field DataField="IDDestino" />
        <Field DataField="IDProducto" />
        <Field DataField="NombreProducto" />
        <Field DataField="Cantidad" />
      </mobile:ObjectList>
      <mobile:Label id="lblTituloProductoDestino" runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Command id="cmdCancelarDestino" runat="server" OnClick="cmdCancelarDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolCantidad" runat="server">
  <mobile:Panel id="panelSolCantidad" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloNombreDestino" runat="server" Text="Destino:" />
      <mobile:Label id="lblNombreDestino" runat="server" />
      <mobile:Label id="lblTituloProductoCantidad" runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Command id="cmdAceptaCantidad" runat="server" OnClick="cmdAceptaCantidad_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCantidad" runat="server" OnClick="cmdCancelaCantidad_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelUbicacionDestino" runat="server">
  <mobile:Panel id="panelSelUbicacionDestino" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblUbicacionDestino" runat="server" Text="Ubicación destino:" />
      <mobile:TextBox id="txtIDUbicacionDestino" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionDestino" runat="server" OnClick="cmdAceptaUbicacionDestino_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionDestino" runat="server" OnClick="cmdCancelaUbicacionDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelContenedor" runat="server">
  <mobile:Panel id="panelSelContenedor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblContenedor" runat="server" Text="Contenedor:" />
      <mobile:TextBox id="txtIDContenedor" runat="server" />
      <mobile:Command id="cmdAceptaContenedor" runat="server" OnClick="cmdAceptaContenedor_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaContenedor" runat="server" OnClick="cmdCancelaContenedor_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
