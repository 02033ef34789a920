<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ResurtidoAutomatico" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaProducto" runat="server">
  <mobile:Panel id="PanelSeleccionaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaUbicacion" runat="server">
  <mobile:Panel id="PanelSolicitaUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma" runat="server" />
      <mobile:Label id="lblTituloSolicitaUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionOrigen" runat="server" OnClick="cmdAceptaUbicacionOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionOrigen" runat="server" OnClick="cmdCancelaUbicacionOrigen_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaUbicacionDestino" runat="server" OnClick="cmdAceptaUbicacionDestino_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionDestino" runat="server" OnClick="cmdCancelaUbicacionDestino_Click" Text="Cancelar" />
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
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaResurtido" runat="server">
  <mobile:Panel id="PanelSolicitaResurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cantidad a resurtir:" />
      <mobile:TextBox id="txtCantidadConf" runat="server" />
      <mobile:Label id="lblPalletConf" runat="server" Text="Confirme el pallet:" />
      <mobile:TextBox id="txtPalletConf" runat="server" />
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
      <mobile:Label id="lblContenedor" runat="server" Text="Contenedor:" />
      <mobile:Label id="lblContenedorDesc" runat="server" />
      <mobile:Label id="lblCantidadRequerida" runat="server" />
      <mobile:Label id="lblCantidadRequeridaDesc" runat="server" />
      <mobile:Label id="lblCantidadSurtida" runat="server" />
      <mobile:Label id="lblCantidadSurtidaDesc" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadDesc" runat="server" />
      <mobile:Label id="lblCantidadCajas" runat="server" Text="Cantidad de cajas:" />
      <mobile:Label id="lblCantidadCajasDesc" runat="server" />
      <mobile:Label id="lblUnidades" runat="server" Text="Unidades:" />
      <mobile:Label id="lblUnidadesDesc" runat="server" />
      <mobile:Label id="lblConjunto" runat="server" Text="Pallet:" />
      <mobile:Label id="lblConjuntoDesc" runat="server" />
      <mobile:Label id="lblCantidadConf" runat="server" />
      <mobile:Command id="cmdAceptaSurtido" runat="server" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtido" runat="server" Text="Cancelar" />
      <mobile:Command id="cmdOtraTarea" runat="server" OnClick="cmdOtraTarea_Click" Text="OtraTarea" />
      <mobile:Command id="cmdAceptaResurtido" runat="server" OnClick="cmdAceptaResurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaResurtido" runat="server" OnClick="cmdCancelaResurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaResurtido" runat="server">
  <mobile:Panel id="PanelConfirmaResurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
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
      <mobile:Command id="cmdConfirmaResurtido" runat="server" OnClick="cmdConfirmaResurtido_Click" Text="ConfirmaResurtido" />
      <mobile:Command id="cmdTerminaResurtido" runat="server" OnClick="cmdTerminaResurtido_Click" Text="TerminaResurtido" />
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
<mobile:Form id="frmError1" runat="server">
  <mobile:Panel id="PanelError1" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionEstacion" runat="server">
  <mobile:Panel id="PanelSeleccionEstacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Estación destino:" />
      <mobile:TextBox id="txtEstacion" runat="server" />
      <mobile:Command id="cmdAceptaEstacion" runat="server" OnClick="cmdAceptaEstacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEstacion" runat="server" OnClick="cmdCancelaEstacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionEstacionOrigen" runat="server">
  <mobile:Panel id="PanelSeleccionEstacionOrigen" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Estación origen:" />
      <mobile:TextBox id="txtEstacionOrigen" runat="server" />
      <mobile:Command id="cmdAceptaEstacionOrigen" runat="server" OnClick="cmdAceptaEstacionOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEstacionOrigen" runat="server" OnClick="cmdCancelaEstacionOrigen_Click" Text="Cancelar" />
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
<mobile:Form id="frmSolicitaContenedor" runat="server">
  <mobile:Panel id="PanelSolicitaContenedor" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Contenedor:" />
      <mobile:TextBox id="txtIDContenedor" runat="server" />
      <mobile:Command id="cmdAceptaContenedor" runat="server" OnClick="cmdAceptaContenedor_Click" Text="Aceptar" />
      <mobile:Command id="cmdAceptaContenedorUbicar" runat="server" OnClick="cmdAceptaContenedorUbicar_Click" Text="Aceptar" />
      <mobile:Label id="lblTituloSolicitaContenedor" runat="server" />
      <mobile:Command id="cmdCancelaContenedor" runat="server" OnClick="cmdCancelaContenedor_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaUbicacionContenedor" runat="server">
  <mobile:Panel id="PanelSolicitaUbicacionContenedor" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtIDUbicacionCont" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionCont" runat="server" OnClick="cmdAceptaUbicacionCont_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionCont" runat="server" OnClick="cmdCancelaUbicacionCont_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
