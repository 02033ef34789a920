<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_UbicaEnAnden" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionEquipo" runat="server">
  <mobile:Panel id="PanelSeleccionEquipo" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionEstacion" runat="server">
  <mobile:Panel id="PanelSeleccionEstacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEtiquetaMaestra" runat="server">
  <mobile:Panel id="PanelEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmLocalidadInicial" runat="server">
  <mobile:Panel id="PanelLocalidadInicial" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaSalirSurtido" runat="server">
  <mobile:Panel id="PanelConfirmaSalirSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific15" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmValidaProducto" runat="server">
  <mobile:Panel id="PanelValidaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblProducto" runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label id="lblLote" runat="server" />
      <mobile:Label id="lblLoteDesc" runat="server" />
      <mobile:Label id="lblCalidad" runat="server" Text="Estado de calidad:" />
      <mobile:Label id="lblCalidadDesc" runat="server" />
      <mobile:Label id="lblCajaXConjunto" runat="server" Text="Cajas por pallet:" />
      <mobile:Label id="lblCajaXConjuntoDesc" runat="server" />
      <mobile:Label id="lblUnidadXCaja" runat="server" Text="Unidades por caja:" />
      <mobile:Label id="lblUnidadXCajaDesc" runat="server" />
      <mobile:Label id="lblContenedor" runat="server" Text="Tipo de contenedor:" />
      <mobile:Label id="lblContenedorDesc" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadDesc" runat="server" />
      <mobile:Label id="lblCantidadCajas" runat="server" Text="Cajas:" />
      <mobile:Label id="lblCantidadCajasDesc" runat="server" />
      <mobile:Label id="lblUnidades" runat="server" Text="Unidades:" />
      <mobile:Label id="lblUnidadesDesc" runat="server" />
      <mobile:Label id="lblCantidadConf" runat="server" Text="Confirme la cantidad:" />
      <mobile:TextBox id="txtCantidadConf" runat="server" />
      <mobile:Command id="cmdAceptaCantidad" runat="server" OnClick="cmdAceptaCantidad_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCantidad" runat="server" OnClick="cmdCancelaCantidad_Click" Text="Cancelar" />
      <mobile:Label id="lblDestino" runat="server" Text="Destino:" />
      <mobile:Label id="lblDestinoID" runat="server" />
      <mobile:Label id="lblDestinoDesc" runat="server" />
      <mobile:Label runat="server" Text="Documento de salida:" />
      <mobile:Label id="lblIDDocumentoSalida" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacionFinal" runat="server">
  <mobile:Panel id="PanelUbicacionFinal" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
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
    <mobile:DeviceSpecific id="Devicespecific17" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacionEtiqueta" runat="server">
  <mobile:Panel id="PanelUbicacionEtiqueta" runat="server">
    <mobile:DeviceSpecific id="Devicespecific12" runat="server"><Choice><ContentTemplate>
      <mobile:TextBox id="txtEtiquetaM" runat="server" />
      <mobile:Label runat="server" Text="Ubicación de staging:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Label id="lblEtiqueta" runat="server" />
      <mobile:Label id="lblConjuncion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionEtiqueta" runat="server" OnClick="cmdAceptaUbicacionEtiqueta_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionEtiqueta" runat="server" OnClick="cmdCancelaUbicacionEtiqueta_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaProducto" runat="server">
  <mobile:Panel id="PanelSolicitaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific14" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaSalirProceso" runat="server">
  <mobile:Panel id="PanelConfirmaSalirProceso" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblPreguntaAccion" runat="server" />
      <mobile:Command id="cmdAceptaSalirProceso" runat="server" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSalirProceso" runat="server" Text="Cancelar" />
      <mobile:Command id="cmdUbicarEnAnden" runat="server" OnClick="cmdUbicarEnAnden_Click" Text="UbicarEnAnden" />
      <mobile:Command id="cmdAceptaSalirSurtido" runat="server" OnClick="cmdAceptaSalirSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSalirSurtido" runat="server" OnClick="cmdCancelaSalirSurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaDestino" runat="server">
  <mobile:Panel id="PanelSeleccionaDestino" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDestinos" runat="server" OnShowItemCommands="addCommandDestinos" OnItemCommand="olDestinos_command" />
      <mobile:Command id="cmdCancelarDestino" runat="server" OnClick="cmdCancelarDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelProductoAUbicar" runat="server">
  <mobile:Panel id="PanelSelProductoAUbicar" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP3" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductos" runat="server" OnShowItemCommands="addCommandProductos" OnItemCommand="olProductos_command" />
      <mobile:Command id="cmdCancelaSelProductoAUbicar" runat="server" OnClick="cmdCancelaSelProductoAUbicar_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmacionAnden" runat="server">
  <mobile:Panel id="PanelConfirmacionAnden" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblmsgConfAnden" runat="server" />
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:Label id="lblAnden" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicacionAnden" runat="server" />
      <mobile:Label runat="server" Text="Etiqueta:" />
      <mobile:Label id="lblEtiquetaSecuencia" runat="server" />
      <mobile:Label runat="server" Text="Confirme la etiqueta:" />
      <mobile:TextBox id="txtEtiquetaSecuencia" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaSec" runat="server" OnClick="cmdAceptaEtiquetaSec_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaSec" runat="server" OnClick="cmdCancelaEtiquetaSec_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="Form1" runat="server">
</mobile:Form>
