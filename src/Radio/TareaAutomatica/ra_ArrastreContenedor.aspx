<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ArrastreContenedor" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionContenedor" runat="server">
  <mobile:Panel id="PanelSeleccionContendor" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTitulodgdgwertr" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="Label20fhddggg" runat="server" Text="Contenedor vacío:" />
      <mobile:TextBox id="txtIDContendor" runat="server" />
      <mobile:Label id="Label1h78" runat="server" />
      <mobile:Command id="cmdAceptaContendedor" runat="server" OnClick="cmdAceptaContendedor_Click" Text="Aceptar" />
      <mobile:Command id="cmdMenuInicio" runat="server" OnClick="cmdMenuInicio_Click" Text="Menú" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicacionTemporal" runat="server">
  <mobile:Panel id="PanelUbicacionTemporal" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificUbicacionTemporal" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTitulodfdfgsrte" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="Label20fhdfhgg" runat="server" Text="Ubicación de andén o staging:" />
      <mobile:TextBox id="txtUbicacionTemporal" runat="server" />
      <mobile:Label id="Label78651" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionTemporal" runat="server" OnClick="cmdAceptaUbicacionTemporal_Click" Text="Aceptar" />
      <mobile:Command id="cmdMenuInicioUbicacionTemporal" runat="server" OnClick="cmdMenuInicioUbicacionTemporal_Click" Text="Menú" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaConjunto" runat="server">
  <mobile:Panel id="pnlSeleccionaConjunto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTitulo" runat="server" Text="Pallets del contenedor" />
      <mobile:Label id="Label20fhdhfhfeer" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Label id="Label13435" runat="server" />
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
      <mobile:Label id="Label15454" runat="server" Text="Pallets en el contenedor" />
      <mobile:ObjectList id="olConjuntos" runat="server" />
      <mobile:Command id="cmdCancelarConjuntos" runat="server" OnClick="cmdCancelarConjuntos_Click" Text="Regresar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConfirmaUbicacion" runat="server">
  <mobile:Panel id="PanelConfirmaUbicacion" runat="server">
    <mobile:DeviceSpecific id="DevicespecificConfirmaUbicacion" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label2790" runat="server" Text="Lleve el pallet a la ubicación" />
      <mobile:Label id="Label3jjtgj" runat="server" Text="Área:" />
      <mobile:Label id="lblArea" runat="server" />
      <mobile:Label id="Label11fhdhj" runat="server" Text="Sector:" />
      <mobile:Label id="lblSector" runat="server" />
      <mobile:Label id="Label4kghjk" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasillo" runat="server" />
      <mobile:Label id="Label1578989" runat="server" Text="Lado:" />
      <mobile:Label id="lblLado" runat="server" />
      <mobile:Label id="Label6ddgh" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXY" runat="server" />
      <mobile:Label id="Label9fghdjhjh" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Label id="Label13fghgfjdf" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtIDUbicacion" runat="server" />
      <mobile:Label id="Label12ghfhjgjr" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdIniciaCancelaProceso" runat="server" OnClick="cmdIniciaCancelaProceso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmCancelaProceso" runat="server">
  <mobile:Panel id="pnlCancelaProceso" runat="server">
    <mobile:DeviceSpecific id="DevicespecificCancelar2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label263264" runat="server" Text="Cancelar el arrastre del contenedor" />
      <mobile:Label id="Label3ruty" runat="server" Text="¿Desea cancelar el proceso?" />
      <mobile:Label id="Label11fhjgjhkd" runat="server" />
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
      <mobile:Label id="Label256758" runat="server" Text="Pallet a ubicar:" />
      <mobile:Label id="lblPallet" runat="server" />
      <mobile:Label id="Label3trjfjh" runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label id="Label11fghdhrt" runat="server" Text="Descripción:" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Label id="Label4gfdgdgh" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Label id="Label154465" runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtIDConjuntoUbica" runat="server" />
      <mobile:Label id="Label6dhjgjf" runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="Label9gjfgj" runat="server" />
      <mobile:Label id="Label13fhdhdgfh" runat="server" />
      <mobile:Command id="cmdUbicaProducto" runat="server" OnClick="cmdUbicaProducto_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaUbicacionManual" runat="server">
  <mobile:Panel id="pnlfrmSeleccionaUbicacionManual" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific3dd" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblTitulo455" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="Label16fhdh444" runat="server" Text="No hay ubicación sugerida para el pallet." />
      <mobile:Label id="Label203333" runat="server" Text="Ubicación de almacén general:" />
      <mobile:TextBox id="txtIDUbicacionManual" runat="server" />
      <mobile:Label id="Label1sdfsdf" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionManual" runat="server" OnClick="cmdAceptaUbicacionManual_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmUbicaGeneral" runat="server">
  <mobile:Panel id="PanelUbicaGeneral" runat="server">
    <mobile:DeviceSpecific id="DevicespecificUbicaGeneral" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label25778" runat="server" Text="Lleve el pallet a la ubicación" />
      <mobile:Label id="Label3gjhgj" runat="server" Text="Área:" />
      <mobile:Label id="lblAreaG" runat="server" />
      <mobile:Label id="Label11ryryudgfhg" runat="server" Text="Sector:" />
      <mobile:Label id="lblSectorG" runat="server" />
      <mobile:Label id="Label4jfgjkj" runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasilloG" runat="server" />
      <mobile:Label id="Label167878" runat="server" Text="Lado:" />
      <mobile:Label id="lblLadoG" runat="server" />
      <mobile:Label id="Label6fdhdhjj" runat="server" Text="Posición X, Y:" />
      <mobile:Label id="lblXYG" runat="server" />
      <mobile:Label id="Label9dsghgjk" runat="server" Text="Ubicación:" />
      <mobile:Label id="lblNombreUbicacionG" runat="server" />
      <mobile:Label id="Label13fhfhryru" runat="server" Text="Pallet:" />
      <mobile:Label id="lblPalletG" runat="server" />
      <mobile:Label id="Label7ghjgjf" runat="server" Text="Producto:" />
      <mobile:Label id="lblIProductoG" runat="server" />
      <mobile:Label id="Label10dhdgdgrt" runat="server" Text="Descripción:" />
      <mobile:Label id="lblDescripcionG" runat="server" />
      <mobile:Label id="Label15fhdfh" runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidadG" runat="server" />
      <mobile:Label id="Label14fhggdhfghff" runat="server" Text="Confirme la ubicación:" />
      <mobile:TextBox id="txtIDUbicacionG" runat="server" />
      <mobile:Label id="Label12ghddgfhfjh" runat="server" />
      <mobile:Command id="cmdAceptaUbicacionG" runat="server" OnClick="cmdAceptaUbicacionG_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacionG" runat="server" OnClick="cmdCancelaUbicacionG_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmFinal" runat="server">
  <mobile:Panel id="PanelFinal" runat="server">
    <mobile:DeviceSpecific id="DevicespecificFin" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label23357567" runat="server" Text="Arrastre por contenedor" />
      <mobile:Label id="Label3tubj" runat="server" Text="Los pallets del contenedor quedaron ubicados." />
      <mobile:Label id="Label12sgfhtyrs" runat="server" />
      <mobile:Command id="cmdAceptaFin" runat="server" OnClick="cmdAceptaFin_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label5jfdddgh" runat="server" Text="Error" />
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Label id="Label12dgfhjrtr" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="Label8fghdjfjh" runat="server" Text="Acceso" />
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Label id="Label11fghdhghgf" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
