<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Surtido" %>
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
<mobile:Form id="frmSeleccionAnden" runat="server">
  <mobile:Panel id="PanelSeleccionAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:TextBox id="txtAndenID" runat="server" />
      <mobile:Command id="cmdVistaSorter" runat="server" OnClick="cmdVistaSorter_Click" Text="VistaSorter" />
      <mobile:Command id="cmdVista" runat="server" OnClick="cmdVista_Click" Text="Vista" />
      <mobile:Command id="cmdAceptaAnden" runat="server" OnClick="cmdAceptaAnden_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAnden" runat="server" OnClick="cmdCancelaAnden_Click" Text="Cancelar" />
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
<mobile:Form id="FormB" runat="server">
</mobile:Form>
<mobile:Form id="FormC" runat="server">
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
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Label runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtLocalidadConfirma" runat="server" />
      <mobile:Command id="CmdCancelarVistaDocumentos" runat="server" OnClick="CmdCancelarVistaDocumentos_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionProducto" runat="server">
  <mobile:Panel id="PanelSeleccionProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblLote" runat="server" />
      <mobile:Label id="lblLoteDesc" runat="server" />
      <mobile:Label runat="server" Text="Confirme la cantidad:" />
      <mobile:TextBox id="txtCantidadConf" runat="server" />
      <mobile:Label id="lblPalletConf" runat="server" Text="Confirme el pallet:" />
      <mobile:TextBox id="txtPalletConf" runat="server" />
      <mobile:Label runat="server" Text="Confirme el lote:" />
      <mobile:TextBox id="txtLote" runat="server" />
      <mobile:Label id="lblProducto" runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label id="lblCalidad" runat="server" Text="Estado de calidad:" />
      <mobile:Label id="lblCalidadDesc" runat="server" />
      <mobile:Label id="lblCajaXConjunto" runat="server" Text="Cajas por pallet:" />
      <mobile:Label id="lblCajaXConjuntoDesc" runat="server" />
      <mobile:Label id="lblUnidadXCaja" runat="server" Text="Unidades por caja:" />
      <mobile:Label id="lblUnidadXCajaDesc" runat="server" />
      <mobile:Label id="lblContenedor" runat="server" Text="Tipo de contenedor:" />
      <mobile:Label id="lblContenedorDesc" runat="server" />
      <mobile:Label id="lblCantidadRequerida" runat="server" Text="Cantidad requerida:" />
      <mobile:Label id="lblCantidadRequeridaDesc" runat="server" />
      <mobile:Label id="lblCantidadSurtida" runat="server" Text="Cantidad surtida:" />
      <mobile:Label id="lblCantidadSurtidaDesc" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Label id="lblCantidadDesc" runat="server" />
      <mobile:Label id="lblCantidadCajas" runat="server" Text="Cajas:" />
      <mobile:Label id="lblCantidadCajasDesc" runat="server" />
      <mobile:Label id="lblUnidades" runat="server" Text="Unidades:" />
      <mobile:Label id="lblUnidadesDesc" runat="server" />
      <mobile:Label id="lblConjunto" runat="server" Text="Pallet:" />
      <mobile:Label id="lblConjuntoDesc" runat="server" />
      <mobile:Label id="lblPosicion" runat="server" />
      <mobile:Label runat="server" Text="Cantidad del pallet:" />
      <mobile:Label id="lblCantidadPallet" runat="server" />
      <mobile:Label id="lblCantidadPalletDesc" runat="server" Text="Cantidad requerida por ubicación:" />
      <mobile:Label id="lblCantidadRequeridaDePallets" runat="server" />
      <mobile:Label id="lblCantidadRequeridaDePalletsDesc" runat="server" />
      <mobile:Label runat="server" Text="Posición:" />
      <mobile:Label id="lblPosicionDesc" runat="server" />
      <mobile:Label id="lblCantidadConf" runat="server" />
      <mobile:Command id="cmdAceptaSurtido" runat="server" OnClick="cmdAceptaSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtido" runat="server" OnClick="cmdCancelaSurtido_Click" Text="Cancelar" />
      <mobile:Command id="cmdCambiaUbicacion" runat="server" OnClick="cmdCambiaUbicacion_Click" Text="CambiaUbicacion" />
      <mobile:Command id="cmdAceptaSurtidoConPeso" runat="server" OnClick="cmdAceptaSurtidoConPeso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtidoConPeso" runat="server" Text="Cancelar" />
      <mobile:Command id="cmdCierraSurtido" runat="server" OnClick="cmdCierraSurtido_Click" Text="CierraSurtido" />
      <mobile:Command id="cmdAceptaSurtidoCjaPqt" runat="server" OnClick="cmdAceptaSurtidoCjaPqt_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSurtidoCjaPqt" runat="server" Text="Cancelar" />
      <mobile:Command id="cmdCambiaUbicacion2" runat="server" Text="CambiaUbicacion2" />
      <mobile:Label id="lblLoteConf" runat="server" />
      <mobile:Label id="lblDocumentoSalida" runat="server" Text="Documento de salida:" />
      <mobile:Label id="lblIDDocumentoSalida" runat="server" />
      <mobile:Command id="cmdCancelaCambioUbicacion" runat="server" OnClick="cmdCancelaCambioUbicacion_Click" Text="Cancelar" />
      <mobile:Command id="cmdAceptaCambioUbicacion" runat="server" OnClick="cmdAceptaCambioUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaTarea" runat="server" OnClick="cmdCancelaTarea_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmOtra" runat="server">
  <mobile:Panel id="PanelOtra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionEstacion" runat="server">
  <mobile:Panel id="PanelSeleccionEstacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Estación:" />
      <mobile:TextBox id="txtEstacion" runat="server" />
      <mobile:Label runat="server" Text="Ubicación de inicio:" />
      <mobile:TextBox id="txtIDUbicacionInicio" runat="server" />
      <mobile:Command id="cmdAceptaEstacion" runat="server" OnClick="cmdAceptaEstacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEstacion" runat="server" OnClick="cmdCancelaEstacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmValidaProducto" runat="server">
  <mobile:Panel id="PanelValidaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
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
<mobile:Form id="frmSeleccionaDestino" runat="server">
  <mobile:Panel id="PanelSeleccionaDestino" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDestinos" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDestinos_command" />
      <mobile:Command id="cmdCancelarDestino" runat="server" OnClick="cmdCancelarDestino_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionDestinoVista" runat="server">
  <mobile:Panel id="PanelSeleccionDestinoVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDestinosVista" runat="server" OnShowItemCommands="addCommandVista" OnItemCommand="olDestinosVista_command" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionSorterVista" runat="server">
  <mobile:Panel id="PanelSeleccionSorterVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olSorterVista" runat="server" />
      <mobile:Command id="CmdCancelarVista" runat="server" OnClick="CmdCancelarVista_Click" Text="Cancelar" />
      <mobile:Command id="CmdCancelarVistaSorter" runat="server" OnClick="CmdCancelarVistaSorter_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDetalleSurtido" runat="server">
  <mobile:Panel id="PanelDetalleSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific12" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olProductos" runat="server" />
      <mobile:Command id="cmdCancelarDetSurt" runat="server" OnClick="cmdCancelarDetSurt_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaSalirSurtido" runat="server">
  <mobile:Panel id="PanelConfirmaSalirSurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific13" runat="server"><Choice><ContentTemplate>
      <mobile:Command id="cmdAceptaSalirSurtido" runat="server" OnClick="cmdAceptaSalirSurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaSalirSurtido" runat="server" OnClick="cmdCancelaSalirSurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionEstacionVista" runat="server">
  <mobile:Panel id="PanelSeleccionEstacionVista" runat="server">
    <mobile:DeviceSpecific id="Devicespecific14" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olEstacionesVista" runat="server" OnShowItemCommands="addCommandEstaciones" OnItemCommand="olEstacionesVista_command" />
      <mobile:Command id="CmdCancelarEstaciones" runat="server" OnClick="CmdCancelarEstaciones_Click" Text="Cancelar" />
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
<mobile:Form id="frmSolicitaDocumento" runat="server">
  <mobile:Panel id="PanelSolicitaDocumento" runat="server">
    <mobile:DeviceSpecific id="Devicespecific16" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Documento a surtir:" />
      <mobile:TextBox id="txtIDDocumento" runat="server" />
      <mobile:Command id="cmdAceptaDocumento" runat="server" OnClick="cmdAceptaDocumento_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDocumento" runat="server" OnClick="cmdCancelaDocumento_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolicitaPallet" runat="server">
  <mobile:Panel id="PanelSolicitaPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific17" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet a surtir:" />
      <mobile:TextBox id="txtIDConjuntoSP" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProductoSP" runat="server" />
      <mobile:Label id="lblNombreProductoSP" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:Label id="LblCantidadSP" runat="server" />
      <mobile:Command id="cmdAceptaPallet" runat="server" OnClick="cmdAceptaPallet_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaPallet" runat="server" OnClick="cmdCancelaPallet_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmCambiaUbicacion" runat="server">
  <mobile:Panel id="PanelCambiaUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific18" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtIDUbicacionCambia" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVistaDocumento" runat="server">
  <mobile:Panel id="PnlVistaDocumento" runat="server">
    <mobile:DeviceSpecific id="Devicespecific19" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olVistaDocumentos" runat="server" OnItemCommand="olVistaDocumentos_command" OnShowItemCommands="addCommandVistaDocumentos" />
      <mobile:Command id="cmdVistaDocumento" runat="server" OnClick="cmdVistaDocumento_Click" Text="VistaDocumento" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmTareasReprocesando" runat="server">
  <mobile:Panel id="PanelTareasReprocesando" runat="server">
    <mobile:DeviceSpecific id="Devicespecific23" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgSurtidoReproceso" runat="server" />
      <mobile:Command id="cmdVistaTareas" runat="server" OnClick="cmdVistaTareas_Click" Text="VistaTareas" />
      <mobile:Command id="cmdRegresar" runat="server" OnClick="cmdRegresar_Click" Text="Regresar" />
      <mobile:Command id="cmdContinuar" runat="server" OnClick="cmdContinuar_Click" Text="Continuar" />
      <mobile:Command id="cmdLlevaAnden" runat="server" OnClick="cmdLlevaAnden_Click" Text="LlevaAnden" />
      <mobile:ObjectList id="olTareasReprocesando" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmacionAnden" runat="server">
  <mobile:Panel id="PanelConfirmacionAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific24" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:Label id="lblAndenDesc" runat="server" />
      <mobile:Label runat="server" Text="Confirme el andén:" />
      <mobile:TextBox id="txtAndenConf" runat="server" />
      <mobile:Label id="lblAndenUbicacion" runat="server" />
      <mobile:Label id="lblmsgConfAnden" runat="server" />
      <mobile:Label id="lblAndenUbicacionConf" runat="server" />
      <mobile:Command id="cmdConfirmaAnden" runat="server" OnClick="cmdConfirmaAnden_Click" Text="ConfirmaAnden" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaCierreTarea" runat="server">
  <mobile:Panel id="PanelConfirmaCierreTarea" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMensaje" runat="server" />
      <mobile:Command id="cmdAceptaCierre" runat="server" OnClick="cmdAceptaCierre_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCierre" runat="server" OnClick="cmdCancelaCierre_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacionEmpaque" runat="server">
  <mobile:Panel id="pnlUbicacionEmpaqueSugerida" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP3" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="pnlConfirmaUbicacionEmpaque" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblSectorEA" runat="server" Text="Sector:" />
      <mobile:Label id="lblSectorE" runat="server" />
      <mobile:Label id="lblPasilloEA" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasilloE" runat="server" />
      <mobile:Label id="lblLadoEA" runat="server" Text="Lado:" />
      <mobile:Label id="lblLadoE" runat="server" />
      <mobile:Label id="lblXYEA" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXYE" runat="server" />
      <mobile:Label id="lblNombreUbicacionEA" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacionE" runat="server" />
      <mobile:Label id="lblmsgConfAnden" runat="server" />
      <mobile:Label runat="server" Text="Ubicación de empaque:" />
      <mobile:TextBox id="txtIDUbicacionEmpaque" runat="server" />
      <mobile:Command id="cmdConfirmaUbicacionEmpaque" runat="server" OnClick="cmdConfirmaUbicacionEmpaque_Click" Text="ConfirmaUbicacionEmpaque" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
