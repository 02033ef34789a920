<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Inventario" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionCia" runat="server">
  <mobile:Panel id="PanelSelecionCia" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloCia" runat="server" Text="Compañía" />
      <mobile:ObjectList id="olCias" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olCias_command" />
      <mobile:Command id="cmdCancelaInv2" runat="server" OnClick="cmdCancelaInv2_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNumeroConteo" runat="server">
  <mobile:Panel id="PanelNumeroConteo" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloConteo" runat="server" Text="Inventario Inicial" />
      <mobile:Label runat="server" Text="Compañía:" />
      <mobile:Label id="lblCiaID" runat="server" />
      <mobile:Command id="cmdPrimerConteo" runat="server" OnClick="cmdPrimerConteo_Click" Text="Primer Conteo" />
      <mobile:Command id="cmdSegundoConteo" runat="server" OnClick="cmdSegundoConteo_Click" Text="Segundo Conteo" />
      <mobile:Command id="cmdTercerConteo" runat="server" OnClick="cmdTercerConteo_Click" Text="Tercer Conteo" />
      <mobile:Command id="cmdCuartoConteo" runat="server" OnClick="cmdCuartoConteo_Click" Text="Cuarto Conteo" />
      <mobile:Command id="cmdCancelaInv" runat="server" OnClick="cmdCancelaInv_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConteo" runat="server" />
      <mobile:Label runat="server" Text="Compañía:" />
      <mobile:Label id="lblCiaDesc_SU" runat="server" />
      <mobile:Label id="lblUbicacionSU" runat="server" Text="Ubicación" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmacionProducto" runat="server">
  <mobile:Panel id="PanelConfirmacionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConteoConfPro" runat="server" />
      <mobile:Label runat="server" Text="Compañía:" />
      <mobile:Label id="lblCiaDesc_CP" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDes_CP" runat="server" />
      <mobile:Label id="lblHayProducto" runat="server" Text="¿Hay producto en la ubicación?" />
      <mobile:Command id="cmdHayProductoSI" runat="server" OnClick="cmdHayProductoSI_Click" Text="Sí" />
      <mobile:Command id="cmdHayProductoNO" runat="server" OnClick="cmdHayProductoNO_Click" Text="No" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionEtiqueta" runat="server">
  <mobile:Panel id="PanelSeleccionEtiqueta" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConteoEtq" runat="server" />
      <mobile:Label runat="server" Text="Compañía:" />
      <mobile:Label id="lblCiaDesc_SE" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDesc_SE" runat="server" />
      <mobile:Label id="lblEtiquetaSE" runat="server" Text="Etiqueta" />
      <mobile:TextBox id="txtEtiquetaID" runat="server" />
      <mobile:Command id="cmdAceptaEtiqueta" runat="server" OnClick="cmdAceptaEtiqueta_Click" Text="Aceptar" />
      <mobile:Command id="cmdCerrarUbicacion" runat="server" OnClick="cmdCerrarUbicacion_Click" Text="Cerrar Ubicación" />
      <mobile:Command id="cmdCancelaEtiqueta" runat="server" OnClick="cmdCancelaEtiqueta_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConteoProd" runat="server" />
      <mobile:Label runat="server" Text="Compañía:" />
      <mobile:Label id="lblCiaDesc_SP" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDesc_SP" runat="server" />
      <mobile:Label runat="server" Text="Etiqueta:" />
      <mobile:Label id="lblEtiqueta_SP" runat="server" />
      <mobile:Label id="lblProductoSP" runat="server" Text="Producto" />
      <mobile:TextBox id="txtProductoID" runat="server" />
      <mobile:Label id="lblCantidadSP" runat="server" Text="Cantidad" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmProductoCantidad" runat="server">
  <mobile:Panel id="PanelProductoCantidad" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDatosGenerales" runat="server">
  <mobile:Panel id="PanelDatosGenerales" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConteo_DG" runat="server" />
      <mobile:Label id="lblCiaID_DG" runat="server" />
      <mobile:Label id="lblCiaDesc_DG" runat="server" />
      <mobile:Label id="lblUbicaID_DG" runat="server" />
      <mobile:Label id="lblUbicaDesc_DG" runat="server" />
      <mobile:Label id="lblEtiquetalbl" runat="server" />
      <mobile:Label id="lblEtiqueta_DG" runat="server" />
      <mobile:Label id="lblProductoID_DG" runat="server" />
      <mobile:Label id="lblProductoDesc_DG" runat="server" />
      <mobile:Label id="lblEdoCalidadID" runat="server" Text="Estado de calidad:" />
      <mobile:TextBox id="txtEdoCalID" runat="server" />
      <mobile:Label id="lblTipoContenedorID" runat="server" Text="Tipo de contenedor:" />
      <mobile:TextBox id="txtTipoContenedorID" runat="server" />
      <mobile:Label id="lblLoteF" runat="server" Text="Lote fabricante:" />
      <mobile:TextBox id="txtLoteF" runat="server" />
      <mobile:Label id="lblLoteP" runat="server" Text="Lote proveedor:" />
      <mobile:TextBox id="txtLoteP" runat="server" />
      <mobile:Label id="lblUnidadCaja" runat="server" Text="Unidades por caja:" />
      <mobile:TextBox id="txtUnidadCaja" runat="server" />
      <mobile:Label id="lblCajaXConjunto" runat="server" Text="Cajas por pallet:" />
      <mobile:TextBox id="txtCajaXConjunto" runat="server" />
      <mobile:Label id="lblFechaCaducidad" runat="server" Text="Fecha de caducidad:" />
      <mobile:TextBox id="txtFechaCaducidad" runat="server" />
      <mobile:Label id="lblFechaRA" runat="server" Text="Fecha de reanálisis:" />
      <mobile:TextBox id="txtFechaRA" runat="server" />
      <mobile:Command id="cmdAceptaDatosG" runat="server" OnClick="cmdAceptaDatosG_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelarDatosG" runat="server" OnClick="cmdCancelarDatosG_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDatosSupervisor" runat="server">
  <mobile:Panel id="PanelDatosSupervisor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblUsuarioDS" runat="server" Text="Supervisor" />
      <mobile:TextBox id="txtUsuarioID" runat="server" />
      <mobile:Label id="lblPasswordDS" runat="server" Text="Password" />
      <mobile:TextBox id="txtPassword" runat="server" Password="True" />
      <mobile:Label id="lblEtiquetaDS" runat="server" Text="Etiqueta" />
      <mobile:TextBox id="txtEtiquetaSup" runat="server" />
      <mobile:Command id="cmdAceptaSupervisor" runat="server" OnClick="cmdAceptaSupervisor_Click" Text="Aceptar" />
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
<mobile:Form id="frmConfirmaCerrarUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaCerrarUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConteo_CCU" runat="server" />
      <mobile:Label runat="server" Text="Compañía:" />
      <mobile:Label id="lblCompaniaDes_CCU" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicacionDes_CCU" runat="server" />
      <mobile:Label id="lblMensaje_CCU" runat="server" />
      <mobile:Label id="lblMensaje2_CCU" runat="server" />
      <mobile:Command id="cmdAcepta_CCU" runat="server" OnClick="cmdAcepta_CCU_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancela_CCU" runat="server" OnClick="cmdCancela_CCU_Click" Text="Cancelar" />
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
