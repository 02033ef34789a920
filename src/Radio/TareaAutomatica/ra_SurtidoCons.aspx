<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_SurtidoCons" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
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
<mobile:Form id="frmSeleccionEstacion" runat="server">
  <mobile:Panel id="PanelSeleccionEstacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Estación:" />
      <mobile:TextBox id="txtEstacion" runat="server" />
      <mobile:Command id="cmdAceptaEstacion" runat="server" OnClick="cmdAceptaEstacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEstacion" runat="server" OnClick="cmdCancelaEstacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEtiquetaMaestra" runat="server">
  <mobile:Panel id="PanelEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaM" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaM" runat="server" OnClick="cmdAceptaEtiquetaM_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaM" runat="server" OnClick="cmdCancelaEtiquetaM_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmLocalidadInicial" runat="server">
  <mobile:Panel id="PanelLocalidadInicial" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaSalirSurtido" runat="server">
  <mobile:Panel id="PanelConfirmaSalirSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific15" runat="server"><Choice><ContentTemplate>
      <mobile:Command id="cmdCancelaSalirSurtido" runat="server" OnClick="cmdCancelaSalirSurtido_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaSalirSurtido" runat="server" OnClick="cmdAceptaSalirSurtido_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmValidaProducto" runat="server">
  <mobile:Panel id="PanelValidaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblValProdDesc" runat="server" />
      <mobile:Label id="lblValProdCod" runat="server" />
      <mobile:Label runat="server" Text="Confirme el producto:" />
      <mobile:TextBox id="txtValProducto" runat="server" />
      <mobile:Command id="cmdAceptaValProducto" runat="server" OnClick="cmdAceptaValProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaValProducto" runat="server" OnClick="cmdCancelaValProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Confirme la cantidad:" />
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
      <mobile:Label id="lblContenedor" runat="server" Text="Tipo de contenedor:" />
      <mobile:Label id="lblContenedorDesc" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadDesc" runat="server" />
      <mobile:Label id="lblCantidadCajas" runat="server" Text="Cajas:" />
      <mobile:Label id="lblCantidadCajasDesc" runat="server" />
      <mobile:Label id="lblUnidades" runat="server" Text="Unidades:" />
      <mobile:Label id="lblUnidadesDesc" runat="server" />
      <mobile:Label id="lblConjunto" runat="server" Text="Pallet:" />
      <mobile:Label id="lblConjuntoDesc" runat="server" />
      <mobile:Label id="lblCantidadConf" runat="server" />
      <mobile:Command id="cmdAceptaSurtido" runat="server" OnClick="cmdAceptaSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtido" runat="server" OnClick="cmdCancelaSurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacionFinal" runat="server">
  <mobile:Panel id="PanelUbicacionFinal" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación de staging:" />
      <mobile:TextBox id="txtUbicacionFinal" runat="server" />
      <mobile:Label id="lblmsgConfUbiFinal" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionFinal" runat="server" OnClick="cmdAceptaUbicacionFinal_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
