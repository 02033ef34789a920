<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ArrastreContenedor" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionContenedor" runat="server">
  <mobile:Panel id="PanelSeleccionContendor" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloSeleccionContenedor" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="lblLeyendaContenedorVacio" runat="server" Text="Contenedor vacío:" />
      <mobile:TextBox id="txtIDContendor" runat="server" />
      <mobile:Label id="lblEspacioSeleccionContenedor" runat="server" />
      <mobile:Command id="cmdAceptaContendedor" runat="server" OnClick="cmdAceptaContendedor_Click" Text="Aceptar" />
      <mobile:Command id="cmdMenuInicio" runat="server" OnClick="cmdMenuInicio_Click" Text="Menú" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacionTemporal" runat="server">
  <mobile:Panel id="PanelUbicacionTemporal" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificUbicacionTemporal" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloUbicacionTemporal" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="lblLeyendaUbicacionTemporal" runat="server" Text="Ubicación de andén o staging:" />
      <mobile:TextBox id="txtUbicacionTemporal" runat="server" />
      <mobile:Label id="lblEspacioUbicacionTemporal" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionTemporal" runat="server" OnClick="cmdAceptaUbicacionTemporal_Click" Text="Aceptar" />
      <mobile:Command id="cmdMenuInicioUbicacionTemporal" runat="server" OnClick="cmdMenuInicioUbicacionTemporal_Click" Text="Menú" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaConjunto" runat="server">
  <mobile:Panel id="pnlSeleccionaConjunto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTitulo" runat="server" Text="Pallets del contenedor" />
      <mobile:Label id="lblLeyendaPalletConjunto" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Label id="lblEspacioSeleccionaConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdVerLista" runat="server" OnClick="cmdVerLista_Click" Text="Ver lista" />
      <mobile:Command id="cmdUbicarPallets" runat="server" OnClick="cmdUbicarPallets_Click" Text="Ubicar pallets" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVistaConjuntos" runat="server">
  <mobile:Panel id="PanelVistaConjuntos" runat="server">
    <mobile:DeviceSpecific id="DevicespecificVistaConjuntos" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloVistaConjuntos" runat="server" Text="Pallets en el contenedor" />
      <mobile:ObjectList id="olConjuntos" runat="server" />
      <mobile:Command id="cmdCancelarConjuntos" runat="server" OnClick="cmdCancelarConjuntos_Click" Text="Regresar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaUbicacion" runat="server">
    <mobile:DeviceSpecific id="DevicespecificConfirmaUbicacion" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloConfirmaUbicacion" runat="server" Text="Lleve el pallet a la ubicación" />
      <mobile:Label id="lblLeyendaArea" runat="server" Text="Área:" />
      <mobile:Label id="lblArea" runat="server" />
      <mobile:Label id="lblLeyendaSector" runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label id="lblLeyendaPasillo" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label id="lblLeyendaLado" runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label id="lblLeyendaXY" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label id="lblLeyendaNombreUbicacion" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Label id="lblLeyendaConfirmaUbicacion" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Label id="lblEspacioConfirmaUbicacion" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdIniciaCancelaProceso" runat="server" OnClick="cmdIniciaCancelaProceso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmCancelaProceso" runat="server">
  <mobile:Panel id="pnlCancelaProceso" runat="server">
    <mobile:DeviceSpecific id="DevicespecificCancelar2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloCancelaProceso" runat="server" Text="Cancelar el arrastre del contenedor" />
      <mobile:Label id="lblLeyendaCancelaProceso" runat="server" Text="¿Desea cancelar el proceso?" />
      <mobile:Label id="lblEspacioCancelaProceso" runat="server" />
      <mobile:Command id="cmdAceptaCancelaProceso" runat="server" OnClick="cmdAceptaCancelaProceso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCancelaProceso" runat="server" OnClick="cmdCancelaCancelaProceso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:DeviceSpecific id="DevicespecificCancelar" runat="server"><Choice><ContentTemplate>
  </ContentTemplate></Choice></mobile:DeviceSpecific>
</mobile:Form>
<mobile:Form id="frmUbicaPallet" runat="server">
  <mobile:Panel id="panelUbicaPallet" runat="server">
    <mobile:DeviceSpecific id="DevicesUbicaPallet" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblLeyendaPallet" runat="server" Text="Pallet a ubicar:" />
      <mobile:Label id="lblPallet" runat="server" />
      <mobile:Label id="lblLeyendaIDProducto" runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label id="lblLeyendaNombreProducto" runat="server" Text="Descripción:" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Label id="lblLeyendaCantidad" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Label id="lblLeyendaIDConjuntoUbica" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjuntoUbica" runat="server" />
      <mobile:Label id="lblLeyendaCantidadUbica" runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblEspacioUbicaPallet" runat="server" />
      <mobile:Label id="lblEspacioUbicaPallet2" runat="server" />
      <mobile:Command id="cmdUbicaProducto" runat="server" OnClick="cmdUbicaProducto_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaUbicacionManual" runat="server">
  <mobile:Panel id="pnlfrmSeleccionaUbicacionManual" runat="server">
    <mobile:DeviceSpecific id="DevicespecificSeleccionaUbicacionManual" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloSeleccionaUbicacionManual" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="lblLeyendaSinUbicacionSugerida" runat="server" Text="No hay ubicación sugerida para el pallet." />
      <mobile:Label id="lblLeyendaUbicacionManual" runat="server" Text="Ubicación de almacén general:" />
      <mobile:TextBox id="txtIDUbicacionManual" runat="server" />
      <mobile:Label id="lblEspacioSeleccionaUbicacionManual" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionManual" runat="server" OnClick="cmdAceptaUbicacionManual_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicaGeneral" runat="server">
  <mobile:Panel id="PanelUbicaGeneral" runat="server">
    <mobile:DeviceSpecific id="DevicespecificUbicaGeneral" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloUbicaGeneral" runat="server" Text="Lleve el pallet a la ubicación" />
      <mobile:Label id="lblLeyendaAreaG" runat="server" Text="Área:" />
      <mobile:Label id="lblAreaG" runat="server" />
      <mobile:Label id="lblLeyendaSectorG" runat="server" Text="Sector:" />
      <mobile:Label id="lblSectorG" runat="server" />
      <mobile:Label id="lblLeyendaPasilloG" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasilloG" runat="server" />
      <mobile:Label id="lblLeyendaLadoG" runat="server" Text="Lado:" />
      <mobile:Label id="lblLadoG" runat="server" />
      <mobile:Label id="lblLeyendaXYG" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXYG" runat="server" />
      <mobile:Label id="lblLeyendaNombreUbicacionG" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacionG" runat="server" />
      <mobile:Label id="lblLeyendaPalletG" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPalletG" runat="server" />
      <mobile:Label id="lblLeyendaIProductoG" runat="server" Text="Producto:" />
      <mobile:Label id="lblIProductoG" runat="server" />
      <mobile:Label id="lblLeyendaDescripcionG" runat="server" Text="Descripción:" />
      <mobile:Label id="lblDescripcionG" runat="server" />
      <mobile:Label id="lblLeyendaCantidadG" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadG" runat="server" />
      <mobile:Label id="lblLeyendaConfirmaUbicacionG" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtIDUbicacionG" runat="server" />
      <mobile:Label id="lblEspacioUbicaGeneral" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionG" runat="server" OnClick="cmdAceptaUbicacionG_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionG" runat="server" OnClick="cmdCancelaUbicacionG_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmFinal" runat="server">
  <mobile:Panel id="PanelFinal" runat="server">
    <mobile:DeviceSpecific id="DevicespecificFin" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloFinal" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="lblLeyendaFinal" runat="server" Text="Los pallets del contenedor quedaron ubicados." />
      <mobile:Label id="lblEspacioFinal" runat="server" />
      <mobile:Command id="cmdAceptaFin" runat="server" OnClick="cmdAceptaFin_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloError" runat="server" Text="Error" />
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Label id="lblEspacioError" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTituloNoAcceso" runat="server" Text="Acceso" />
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Label id="lblEspacioNoAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
