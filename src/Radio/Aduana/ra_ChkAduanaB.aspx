<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ChkAduanaB" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolicitaConjunto" runat="server">
  <mobile:Panel id="PanelSolicitaConjunto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Label id="lblTituloSolicitaConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaPallet" runat="server" OnClick="cmdCancelaPallet_Click" Text="Cancelar" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVerificacion" runat="server">
  <mobile:Panel id="PanelVerificacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblConjuntoID" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Label runat="server" Text="Lote fabricante:" />
      <mobile:TextBox id="txtLoteFabricante" runat="server" />
      <mobile:Label id="lblLoteFabricante" runat="server" />
      <mobile:Label runat="server" Text="Lote proveedor:" />
      <mobile:TextBox id="txtLoteProveedor" runat="server" />
      <mobile:Label id="lblLoteProveedor" runat="server" />
      <mobile:Label runat="server" Text="Lote interno:" />
      <mobile:TextBox id="txtLoteInterno" runat="server" />
      <mobile:Label id="lblLoteInterno" runat="server" />
      <mobile:Label runat="server" Text="Unidades por caja:" />
      <mobile:TextBox id="txtUnidadesPorCaja" runat="server" />
      <mobile:Label id="lblUnidadesPorCaja" runat="server" />
      <mobile:Label runat="server" Text="Cajas por pallet:" />
      <mobile:TextBox id="txtCajasPorConjunto" runat="server" />
      <mobile:Label id="lblCajasPorConjunto" runat="server" />
      <mobile:Label runat="server" Text="Fecha de caducidad:" />
      <mobile:TextBox id="txtFechaCaducidad" runat="server" />
      <mobile:Label id="lblFechaCaducidad" runat="server" />
      <mobile:Label runat="server" Text="Fecha de fabricación:" />
      <mobile:TextBox id="txtFechaFabricacion" runat="server" />
      <mobile:Label id="lblFechaFabricacion" runat="server" />
      <mobile:Label id="lblMsgConfirmaVerificacion" runat="server" />
      <mobile:Label id="lblTitulo" runat="server" />
      <mobile:Command id="cmdAceptaVerificacion" runat="server" OnClick="cmdAceptaVerificacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaVerificacion" runat="server" OnClick="cmdCancelaVerificacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloError" runat="server" />
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific17" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloNoAcceso" runat="server" />
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmCancelaPallet" runat="server">
  <mobile:Panel id="PanelCancelaPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloCancelaPallet" runat="server" />
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblIDConjuntoCancelaPallet" runat="server" />
      <mobile:Label id="lblMsgCancelaPallet" runat="server" />
      <mobile:Label id="lblIDSeguridad" runat="server" />
      <mobile:Label runat="server" Text="Clave de seguridad:" />
      <mobile:TextBox id="txtIDSeguridad" runat="server" />
      <mobile:Command id="cmdAceptaCancelaPallet" runat="server" OnClick="cmdAceptaCancelaPallet_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCancelaPallet" runat="server" OnClick="cmdCancelaCancelaPallet_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVerificaProducto" runat="server">
  <mobile:Panel id="PanelValidacionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Label id="lblTituloVerificaProducto" runat="server" />
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblIDConjuntoVerificaProducto" runat="server" />
      <mobile:Command id="cmdAceptaProducto" runat="server" OnClick="cmdAceptaProducto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaProducto" runat="server" OnClick="cmdCancelaProducto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaEstadoCalidad" runat="server">
  <mobile:Panel id="PanelSeleccionaEstadoCalidad" runat="server">
    <mobile:DeviceSpecific id="Devicespecific12" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olEstadosCalidad" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olEstadosCalidad_command" />
      <mobile:Label id="lblMsgConfirmaEstadoCalidad" runat="server" />
      <mobile:Label id="lblTituloSeleccionaEstadoCalidad" runat="server" />
      <mobile:Command id="cmdCancelarEstadoCalidad" runat="server" OnClick="cmdCancelarEstadoCalidad_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfiguracionIngreso" runat="server">
  <mobile:Panel id="PanelConfiguracionIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConfiguracionIngreso" runat="server" />
      <mobile:Label id="lblMostarDatosVerificacion" runat="server" />
      <mobile:Label id="lblVerificaProducto" runat="server" />
      <mobile:Label id="lblVerificaEstadoCalidad" runat="server" />
      <mobile:Label id="lblVerificaCantidad" runat="server" />
      <mobile:Label id="lblVerificaLoteInterno" runat="server" />
      <mobile:Label id="lblVerificaLoteProveedor" runat="server" />
      <mobile:Label id="lblVerificaLoteFabricante" runat="server" />
      <mobile:Label id="lblVerificaArmado" runat="server" />
      <mobile:Label id="lblVerificaFechaCaducidad" runat="server" />
      <mobile:Label id="lblDiasCaducidad" runat="server" />
      <mobile:Label id="lblUbicacionAutomatica" runat="server" />
      <mobile:Label id="lblConfirmacionAutomatica" runat="server" />
      <mobile:Label id="lblVerificacionConCajas" runat="server" />
      <mobile:Label id="lblVerificaFechaFabricacion" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaPreverificacion" runat="server">
  <mobile:Panel id="PanelConfirmaPreverificacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloCPV" runat="server" />
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:Label id="lblConjuntoIDCPV" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadCPV" runat="server" />
      <mobile:Label runat="server" Text="Estado de calidad:" />
      <mobile:Label id="lblIDEstadoCalidadCPV" runat="server" />
      <mobile:Label runat="server" Text="Lote fabricante:" />
      <mobile:Label id="lblLoteFabricanteCPV" runat="server" />
      <mobile:Label runat="server" Text="Lote proveedor:" />
      <mobile:Label id="lblLoteProveedorCPV" runat="server" />
      <mobile:Label runat="server" Text="Lote interno:" />
      <mobile:Label id="lblLoteInternoCPV" runat="server" />
      <mobile:Label runat="server" Text="Unidades por caja:" />
      <mobile:Label id="lblUnidadesXCajaCPV" runat="server" />
      <mobile:Label runat="server" Text="Cajas por pallet:" />
      <mobile:Label id="lblCajasXConjuntoCPV" runat="server" />
      <mobile:Label runat="server" Text="Fecha de caducidad:" />
      <mobile:Label id="lblFechaCaducidadCPV" runat="server" />
      <mobile:Label id="lblMsgCPV" runat="server" />
      <mobile:Label id="lblIDSeguridadCPV" runat="server" />
      <mobile:Label runat="server" Text="Clave de seguridad:" />
      <mobile:TextBox id="txtIDSeguridadCPV" runat="server" />
      <mobile:Label runat="server" Text="Cantidad en unidad de medida de ingreso:" />
      <mobile:Label id="lblCantidadCPVUM" runat="server" />
      <mobile:Label id="lblCantidadCPVUM1" runat="server" />
      <mobile:Command id="cmdAceptaCPV" runat="server" OnClick="cmdAceptaCPV_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCPV" runat="server" OnClick="cmdCancelaCPV_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="Form1" runat="server">
</mobile:Form>
