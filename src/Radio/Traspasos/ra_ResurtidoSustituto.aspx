<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ResurtidoSustituto" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaUbicacion" runat="server">
  <mobile:Panel id="PanelSolicitaUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionOrigen" runat="server" OnClick="cmdAceptaUbicacionOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionOrigen" runat="server" OnClick="cmdCancelaUbicacionOrigen_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaUbicacionDestino" runat="server" OnClick="cmdAceptaUbicacionDestino_Click" Text="Aceptar" />
      <mobile:Label runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Command id="cmdCancelaResurtido" runat="server" OnClick="cmdCancelaResurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaProducto" runat="server">
  <mobile:Panel id="PanelSeleccionaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductos" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olProductos_command" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific444" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Sector:" />
      <mobile:Label id="lblSector2" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo2" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblLado2" runat="server" />
      <mobile:Label runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY2" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion2" runat="server" />
      <mobile:Label runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma2" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionFinal" runat="server" OnClick="cmdAceptaUbicacionFinal_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionFinal" runat="server" OnClick="cmdCancelaUbicacionFinal_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaPallet" runat="server">
  <mobile:Panel id="PanelConfirmaPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProductoF" runat="server" />
      <mobile:Label id="lblNombreProductoF" runat="server" />
      <mobile:Label runat="server" Text="Unidad de medida:" />
      <mobile:Label id="lblUnidadMedidaF" runat="server" />
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblIDConjuntoF" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadF" runat="server" />
      <mobile:Command id="cmdAConfirmaPalletF" runat="server" OnClick="cmdAConfirmaPalletF_Click" Text="AConfirmaPalletF" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEstacion" runat="server">
  <mobile:Panel id="PanelSeleccionaEstacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Estación:" />
      <mobile:TextBox id="txtIDEstacion" runat="server" />
      <mobile:Command id="cmdAceptaEstacion" runat="server" OnClick="cmdAceptaEstacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEstacion" runat="server" OnClick="cmdCancelaEstacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
      <mobile:Command id="cmdSiguiente" runat="server" OnClick="cmdSiguiente_Click" Text="Siguiente" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVistaProductosXestacion" runat="server">
  <mobile:Panel id="pnelVistaProductosXestacion" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductosVistaXEstacion" runat="server" OnItemCommand="olProductosVistaXEstacion_command" OnShowItemCommands="addCommand2" />
      <mobile:Command id="cmdVistaUbicaciones" runat="server" OnClick="cmdVistaUbicaciones_Click" Text="VistaUbicaciones" />
      <mobile:Command id="cmdSalirVistaProductosXestacion" runat="server" OnClick="cmdSalirVistaProductosXestacion_Click" Text="SalirVistaProductosXestacion" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaResurtido" runat="server">
  <mobile:Panel id="PanelSolicitaResurtido" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cantidad a resurtir:" />
      <mobile:TextBox id="txtCantidadConf" runat="server" />
      <mobile:Label id="lblPalletConf" runat="server" Text="Confirme el pallet:" />
      <mobile:TextBox id="txtPalletConf" runat="server" />
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblConjuntoDesc" runat="server" />
      <mobile:Label id="lblProducto" runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label id="lblLote" runat="server" />
      <mobile:Label id="lblLoteDesc" runat="server" />
      <mobile:Label id="lblCalidad" runat="server" />
      <mobile:Label id="lblCalidadDesc" runat="server" />
      <mobile:Label id="lblCajaXConjunto" runat="server" Text="Cajas por pallet:" />
      <mobile:Label id="lblCajaXConjuntoDesc" runat="server" />
      <mobile:Label id="lblUnidadXCaja" runat="server" Text="Unidades por caja:" />
      <mobile:Label id="lblUnidadXCajaDesc" runat="server" />
      <mobile:Label id="lblContenedor" runat="server" />
      <mobile:Label id="lblContenedorDesc" runat="server" />
      <mobile:Label id="lblCantidadRequerida" runat="server" />
      <mobile:Label id="lblCantidadSurtida" runat="server" />
      <mobile:Label id="lblCantidadSurtidaDesc" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadDesc" runat="server" />
      <mobile:Label id="lblCantidadCajas" runat="server" />
      <mobile:Label id="lblCantidadCajasDesc" runat="server" />
      <mobile:Label id="lblUnidades" runat="server" />
      <mobile:Label id="lblUnidadesDesc" runat="server" />
      <mobile:Label id="lblConjunto" runat="server" />
      <mobile:Label id="lblCantidadConf" runat="server" />
      <mobile:Command id="cmdAceptaSurtido" runat="server" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtido" runat="server" Text="Cancelar" />
      <mobile:Label runat="server" Text="Producto original:" />
      <mobile:Label id="lblProductoOrigienalDesc" runat="server" />
      <mobile:Label runat="server" Text="Cantidad requerida:" />
      <mobile:Label id="lblCantRequeridaDesc" runat="server" />
      <mobile:Command id="cmdAceptaResurtido" runat="server" OnClick="cmdAceptaResurtido_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaResurtido" runat="server">
  <mobile:Panel id="PanelConfirmaResurtido" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProductoPS" runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoIDPS" runat="server" />
      <mobile:Label id="lblProductoDescPS" runat="server" />
      <mobile:Label id="lblLotePS" runat="server" />
      <mobile:Label id="lblLoteDescPS" runat="server" />
      <mobile:Label id="lblCalidadPS" runat="server" Text="Estado de calidad:" />
      <mobile:Label id="lblCalidadDescPS" runat="server" />
      <mobile:Label id="lblCajaXConjuntoPS" runat="server" Text="Cajas por pallet:" />
      <mobile:Label id="lblCajaXConjuntoDescPS" runat="server" />
      <mobile:Label id="lblUnidadXCajaPS" runat="server" Text="Unidades por caja:" />
      <mobile:Label id="lblUnidadXCajaDescPS" runat="server" />
      <mobile:Label id="lblCantidadPS" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadDescPS" runat="server" />
      <mobile:Label id="lblCantidadCajasPS" runat="server" Text="Cantidad de cajas:" />
      <mobile:Label id="lblCantidadCajasDescPS" runat="server" />
      <mobile:Label id="lblUnidadesPS" runat="server" Text="Unidades:" />
      <mobile:Label id="lblUnidadesDescPS" runat="server" />
      <mobile:Command id="cmdAceptaSurtido" runat="server" Text="Aceptar" />
      <mobile:Command id="cmdConfirmaResurtido" runat="server" OnClick="cmdConfirmaResurtido_Click" Text="ConfirmaResurtido" />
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
<mobile:Form id="Form1" runat="server">
</mobile:Form>
