<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_DocumentoIngreso" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolTipoIngreso" runat="server">
  <mobile:Panel id="PanelSolTipoIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olTipoIngreso" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olTipoIngreso_command" AutoGenerateFields="False">
        <Field DataField="NombreTipoIngreso" />
        <Field DataField="IDTipoIngreso" />
      </mobile:ObjectList>
      <mobile:Command id="cmdCancelaTipoIngreso" runat="server" OnClick="cmdCancelaTipoIngreso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelSolProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="PanelSolLote" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolDocumentoIngreso" runat="server">
  <mobile:Panel id="PanelSolDocumentoIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Documento de ingreso" />
      <mobile:TextBox id="txtIDDocumentoIngreso" runat="server" />
      <mobile:Label runat="server" Text="Documento de referencia" />
      <mobile:TextBox id="txtDocumentoReferencia" runat="server" />
      <mobile:Command id="cmdAceptaDocumentoIngreso" runat="server" OnClick="cmdAceptaDocumentoIngreso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDocumentoIngreso" runat="server" OnClick="cmdCancelaDocumentoIngreso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolCantidad" runat="server">
  <mobile:Panel id="PanelSolCantidad" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cantidad" />
      <mobile:TextBox id="txtCantidadRequerida" runat="server" />
      <mobile:Label runat="server" Text="Número de partidas:" />
      <mobile:Label id="lblNumeroPartidasCantidad" runat="server" />
      <mobile:Label runat="server" Text="Documento de ingreso:" />
      <mobile:Label id="lblIDDocumentoIngresoCantidad" runat="server" />
      <mobile:Label runat="server" Text="Origen:" />
      <mobile:Label id="lblIDOrigenCantidad" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProductoCantidad" runat="server" />
      <mobile:Label runat="server" Text="Lote fabricante:" />
      <mobile:Label id="lblLoteFabricante" runat="server" />
      <mobile:Label runat="server" Text="Lote proveedor:" />
      <mobile:Label id="lblLoteProveedor" runat="server" />
      <mobile:Label runat="server" Text="Cantidad requerida:" />
      <mobile:Label id="lbltxtCantidadRequerida" runat="server" />
      <mobile:Command id="cmdAceptaCantidad" runat="server" OnClick="cmdAceptaCantidad_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaCantidad" runat="server" OnClick="cmdCancelaCantidad_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmResumenPartida" runat="server">
  <mobile:Panel id="PanelResumenPartida" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Documento de ingreso:" />
      <mobile:Label id="lblIDDocumentoIngreso" runat="server" />
      <mobile:Label runat="server" Text="Origen:" />
      <mobile:Label id="lblIDOrigen" runat="server" />
      <mobile:Label id="lblNombreOrigen" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label id="lblNombreProducto" runat="server" />
      <mobile:Label runat="server" Text="Cantidad ingresada:" />
      <mobile:Label id="lblCantidadIngresada" runat="server" />
      <mobile:Label runat="server" Text="Lote proveedor:" />
      <mobile:Label id="lblLoteProveedor" runat="server" />
      <mobile:Label runat="server" Text="Lote fabricante:" />
      <mobile:Label id="lblLoteFabricante" runat="server" />
      <mobile:Command id="cmdAceptaPartida" runat="server" OnClick="cmdAceptaPartida_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaPartida" runat="server" OnClick="cmdCancelaPartida_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolOrigen" runat="server">
  <mobile:Panel id="PanelSolOrigen" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Origen" />
      <mobile:TextBox id="txtIDOrigen" runat="server" />
      <mobile:Label runat="server" Text="Documento de ingreso:" />
      <mobile:Label id="lblIDDocumentoIngresoOrigen" runat="server" />
      <mobile:Command id="cmdAceptaOrigen" runat="server" OnClick="cmdAceptaOrigen_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOrigen" runat="server" OnClick="cmdCancelaOrigen_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
  <mobile:Panel id="Panel1" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolConjunto" runat="server">
  <mobile:Panel id="PanelSolConjunto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Label runat="server" Text="Documento de ingreso:" />
      <mobile:Label id="lblIDDocumentoIngresoConjunto" runat="server" />
      <mobile:Label runat="server" Text="Número de partidas:" />
      <mobile:Label id="lblNumeroPartidasConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCanelaConjunto" runat="server" OnClick="cmdCanelaConjunto_Click" Text="Cancelar" />
      <mobile:Command id="cmdCerrarDocumentoIngreso" runat="server" OnClick="cmdCerrarDocumentoIngreso_Click" Text="Cerrar documento" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
