<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_SurtidoSeleccion" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionEquipo" runat="server">
  <mobile:Panel id="PanelSeleccionEquipo" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Equipo:" />
      <mobile:TextBox id="txtEquipoID" runat="server" />
      <mobile:Command id="cmdAceptaEquipo" runat="server" OnClick="cmdAceptaEquipo_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEquipo" runat="server" OnClick="cmdCancelaEquipo_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionDestino" runat="server">
  <mobile:Panel id="PanelSeleccionDestino" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Destino:" />
      <mobile:TextBox id="txtDestinoID" runat="server" />
      <mobile:Command id="cmdBuscaDestino" runat="server" OnClick="cmdBuscaDestino_Click" Text="BuscaDestino" />
      <mobile:Command id="cmdSalir" runat="server" OnClick="cmdSalir_Click" Text="Salir" />
      <mobile:Command id="cmdAceptaDestino" runat="server" OnClick="cmdAceptaDestino_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDestino" runat="server" OnClick="cmdCancelaDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmBuscaDestino" runat="server">
  <mobile:Panel id="PanelBuscaDestino" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Nombre del destino:" />
      <mobile:TextBox id="txtNombreDestino" runat="server" />
      <mobile:Command id="cmdAceptaBuscaDestino" runat="server" OnClick="cmdAceptaBuscaDestino_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaBuscaDestino" runat="server" OnClick="cmdCancelaBuscaDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionDestinoVista" runat="server">
  <mobile:Panel id="PanelSeleccionDestinoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific13" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDestinosVista" runat="server" OnShowItemCommands="addCommandDestinosVista" OnItemCommand="olDestinosVista_command" />
      <mobile:Command id="cmdCancelaDestinosVista" runat="server" OnClick="cmdCancelaDestinosVista_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Label id="lblDestinoID" runat="server" />
      <mobile:Label id="lblNombreDestino" runat="server" />
      <mobile:Label id="lblDocumentoSalidaU" runat="server" />
      <mobile:Label id="lblPesoU" runat="server" />
      <mobile:Label id="lblVolumenU" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
      <mobile:Command id="cmdCierraDocumento" runat="server" OnClick="cmdCierraDocumento_Click" Text="CierraDocumento" />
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
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="Panel1" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtProductoID" runat="server" />
      <mobile:Label id="lblUbicacionID" runat="server" />
      <mobile:Label id="lblUbicacionDesc" runat="server" />
      <mobile:Label id="lblDocumentoSalidaP" runat="server" />
      <mobile:Label id="lblPesoP" runat="server" />
      <mobile:Label id="lblVolumenP" runat="server" />
      <mobile:Command id="cmdCancelaConsultaConjunto" runat="server" OnClick="cmdCancelaConsultaConjunto_Click" Text="Cancelar" />
      <mobile:Command id="cmdCancelaConsultaProducto" runat="server" OnClick="cmdCancelaConsultaProducto_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
      <mobile:Command id="cmdVistaProducto" runat="server" OnClick="cmdVistaProducto_Click" Text="VistaProducto" />
      <mobile:Command id="cmdVistaConjunto" runat="server" OnClick="cmdVistaConjunto_Click" Text="VistaConjunto" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProductoVista" runat="server">
  <mobile:Panel id="PanelSeleccionProductoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductosVista" runat="server" OnShowItemCommands="addCommandProductosVista" OnItemCommand="olProductosVista_command" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionConjuntoVista" runat="server">
  <mobile:Panel id="PanelSeleccionConjuntoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olConjuntosVista" runat="server" OnShowItemCommands="addCommandConjuntosVista" OnItemCommand="olConjuntosVista_command" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSurtidoSeleccion" runat="server">
  <mobile:Panel id="PanelSurtidoSeleccion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Label id="lblUnidadMedida" runat="server" Text="Unidad de medida:" />
      <mobile:Label id="lblUnidadMedidaDesc" runat="server" />
      <mobile:Command id="cmdAceptaSurtidoSeleccion" runat="server" OnClick="cmdAceptaSurtidoSeleccion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtidoSeleccion" runat="server" OnClick="cmdCancelaSurtidoSeleccion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmAvisoUbicacion" runat="server">
  <mobile:Panel id="PanelAvisoUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblDocumentoSalidaAU" runat="server" />
      <mobile:Label id="lblPesoAU" runat="server" />
      <mobile:Label id="lblVolumenAU" runat="server" />
      <mobile:Label id="lblAvisoAU" runat="server" />
      <mobile:Command id="cmdAceptaAvisoUbicacion" runat="server" OnClick="cmdAceptaAvisoUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAvisoUbicacion" runat="server" OnClick="cmdCancelaAvisoUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmAvisoCierre" runat="server">
  <mobile:Panel id="PanelAvisoCierre" runat="server">
    <mobile:DeviceSpecific id="Devicespecific14" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblDocumentoSalidaC" runat="server" />
      <mobile:Label id="lblPesoC" runat="server" />
      <mobile:Label id="lblVolumenC" runat="server" />
      <mobile:Label id="lblAvisoC" runat="server" />
      <mobile:Command id="cmdAceptaAvisoCierre" runat="server" OnClick="cmdAceptaAvisoCierre_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAvisoCierre" runat="server" OnClick="cmdCancelaAvisoCierre_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEtiquetaMaestra" runat="server">
  <mobile:Panel id="PanelEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific15" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaM" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaM" runat="server" OnClick="cmdAceptaEtiquetaM_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaM" runat="server" OnClick="cmdCancelaEtiquetaM_Click" Text="Cancelar" />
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
