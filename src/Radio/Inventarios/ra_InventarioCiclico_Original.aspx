<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_InventarioCiclico_Original" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloSU" runat="server" Text="Inventario Cíclico" />
      <mobile:Label id="lblUbicacionSU" runat="server" Text="Ubicación" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDesc_SP" runat="server" />
      <mobile:Label id="lblProductoSP" runat="server" Text="Producto" />
      <mobile:TextBox id="txtProductoID" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdBuscaProducto" runat="server" OnClick="cmdBuscaProducto_Click" Text="Buscar Producto" />
      <mobile:Command id="cmdVistaProducto" runat="server" OnClick="cmdVistaProducto_Click" Text="Productos Contados" />
      <mobile:Command id="cmdCierraUbicacion" runat="server" OnClick="cmdCierraUbicacion_Click" Text="Cerrar Ubicación" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaCerrarUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaCerrarUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicacionDes_CCU" runat="server" />
      <mobile:Label id="lblMensaje_CCU" runat="server" />
      <mobile:Label id="lblMensaje2_CCU" runat="server" />
      <mobile:Command id="cmdAcepta_CCU" runat="server" OnClick="cmdAcepta_CCU_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancela_CCU" runat="server" OnClick="cmdCancela_CCU_Click" Text="Cancelar" />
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
<mobile:Form id="frmExisteProducto" runat="server">
  <mobile:Panel id="PanelExisteProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDes_EP" runat="server" />
      <mobile:Label id="lblExisteProducto" runat="server" Text="¿Existe producto en la ubicación?" />
      <mobile:Command id="cmdExisteProductoSI" runat="server" OnClick="cmdExisteProductoSI_Click" Text="Sí" />
      <mobile:Command id="cmdExisteProductoNo" runat="server" OnClick="cmdExisteProductoNo_Click" Text="No" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmCantidadProducto" runat="server">
  <mobile:Panel id="PanelCantidadProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDesc_CP" runat="server" />
      <mobile:Label id="lblProductoID_CP" runat="server" />
      <mobile:Label id="lblProductoDesc_CP" runat="server" />
      <mobile:Label runat="server" Text="Cantidad contada:" />
      <mobile:Label id="lblCantidadContada" runat="server" />
      <mobile:Label runat="server" Text="Unidad de conteo:" />
      <mobile:Label id="lblUnidadConteo" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblFechaCaducidad" runat="server" Text="Fecha de caducidad:" />
      <mobile:TextBox id="txtFechaCaducidad" runat="server" />
      <mobile:Label id="lblUnidadCaja" runat="server" Text="Unidades por caja:" />
      <mobile:TextBox id="txtUnidadCaja" runat="server" />
      <mobile:Label id="lblCajaXConjunto" runat="server" Text="Cajas por pallet:" />
      <mobile:TextBox id="txtCajaXConjunto" runat="server" />
      <mobile:Command id="cmdBusquedaArmado" runat="server" OnClick="cmdBusquedArmado_Click" Text="Buscar Armado" />
      <mobile:Command id="cmdAceptaCantidad" runat="server" OnClick="cmdAceptaCantidad_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelarCantidad" runat="server" OnClick="cmdCancelarCantidad_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaAccion" runat="server">
  <mobile:Panel id="Panel1" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelConfirmaAccion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicacion_CA" runat="server" />
      <mobile:Label id="lblNota" runat="server" />
      <mobile:Command id="cmdConfirmaSiHayProducto" runat="server" OnClick="cmdConfirmaSiHayProducto_Click" Text="Sí hay producto" />
      <mobile:Command id="cmdConfirmaNoHayProducto" runat="server" OnClick="cmdConfirmaNoHayProducto_Click" Text="No hay producto" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionCia" runat="server">
  <mobile:Panel id="PanelSelecionCia" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olCias" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olCias_command" />
      <mobile:Command id="cmdCancelaCia" runat="server" OnClick="cmdCancelaCia_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmBuscaProducto" runat="server">
  <mobile:Panel id="PanelBuscaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific13" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblNombreProducto" runat="server" Text="Nombre" />
      <mobile:TextBox id="txtNombreProducto" runat="server" />
      <mobile:Command id="cmdAceptaBuscaProducto" runat="server" OnClick="cmdAceptaBuscaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaBuscaProducto" runat="server" OnClick="cmdCancelaBuscaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProductoVista" runat="server">
  <mobile:Panel id="PanelSeleccionProductoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductosVista" runat="server" OnShowItemCommands="addCommandProductosVista" OnItemCommand="olProductosVista_command" />
      <mobile:Command id="cmdCancelaProductosVista" runat="server" OnClick="cmdCancelaProductosVista_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConsultaProducto" runat="server">
  <mobile:Panel id="PanelConsultaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific12" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductos" runat="server" OnShowItemCommands="addCommandProductos" OnItemCommand="olProductos_command" />
      <mobile:Command id="cmdAceptaConsultaProducto" runat="server" OnClick="cmdAceptaConsultaProducto_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmEliminaInventarioCiclico" runat="server">
  <mobile:Panel id="PanelEliminaInventarioCiclico" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicaDescE" runat="server" />
      <mobile:Label id="lblProductoIDE" runat="server" />
      <mobile:Label id="lblProductoDescE" runat="server" />
      <mobile:Label id="lblIDEstadoInventario" runat="server" />
      <mobile:Label id="lblEstadoInventario" runat="server" />
      <mobile:Label id="lblUnidadConteoE" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Command id="cmdAceptaEliminaInventarioCiclico" runat="server" OnClick="cmdAceptaEliminaInventarioCiclico_Click" Text="Eliminar" />
      <mobile:Command id="cmdCancelaEliminaInventarioCiclico" runat="server" OnClick="cmdCancelaEliminaInventarioCiclico_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific15" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="fmsSeleccionArmado" runat="server">
</mobile:Form>
<mobile:Form id="frmSeleccionArmado" runat="server">
  <mobile:Panel id="PanelSeleccionArmado" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblArmado" runat="server" Text="Armado" />
      <mobile:ObjectList id="listaArmados" runat="server" OnShowItemCommands="addCommandArmados" OnItemCommand="listArmados_command" />
      <mobile:Label runat="server" Text="Armado:" />
      <mobile:SelectionList id="Seleccion" runat="server" />
      <mobile:Command id="cmdCancelaArmado" runat="server" OnClick="cmdCancelaArmado_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
