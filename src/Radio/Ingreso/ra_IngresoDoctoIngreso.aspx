<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_IngresoDoctoIngreso" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSolAnden" runat="server">
  <mobile:Panel id="PanelSolAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:TextBox id="txtIDAnden" runat="server" />
      <mobile:Command id="cmdAceptaAnden" runat="server" OnClick="cmdAceptaAnden_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAnden" runat="server" OnClick="cmdCancelaAnden_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolDocumentoIngreso" runat="server">
  <mobile:Panel id="PanelSolDocumentoIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDocumentoIngreso" runat="server" OnItemCommand="olDocumentoIngreso_command" OnShowItemCommands="addCommandDocumento" AutoGenerateFields="False">
        <Field DataField="IDDocumentoIngreso" />
        <Field DataField="IDRecepcionTransporte" />
        <Field DataField="IDTipoIngreso" />
        <Field DataField="IDBodega" />
        <Field DataField="NombreBodega" />
        <Field DataField="NombreCompania" />
        <Field DataField="NombreTipoIngreso" />
        <Field DataField="IDEstadoIngreso" />
        <Field DataField="NombreEstadoIngreso" />
        <Field DataField="IDCompania" />
      </mobile:ObjectList>
      <mobile:Command id="cmdCancelaDocumentoIngreso" runat="server" OnClick="cmdCancelaDocumentoIngreso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDetalleIngreso" runat="server">
  <mobile:Panel id="PanelDetalleIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDetalleProducto" runat="server" />
      <mobile:ObjectList id="olDetalleIngreso" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDetalleIngreso_command" />
      <mobile:Command id="cmdRecepcionPorCodigo" runat="server" OnClick="cmdRecepcionPorCodigo_Click" Text="RecepcionPorCodigo" />
      <mobile:Command id="cmdCancelaDetalleIngreso" runat="server" OnClick="cmdCancelaDetalleIngreso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmRecepcionXCodigo" runat="server">
  <mobile:Panel id="pnlRecepcionXCodigo" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label runat="server" Text="Código:" />
      <mobile:TextBox id="txtCodigo" runat="server" />
      <mobile:Command id="cmdAceptaRecepcionPorCodigo" runat="server" OnClick="cmdAceptaRecepcionPorCodigo_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaRecepcionPorCodigo" runat="server" OnClick="cmdCancelaRecepcionPorCodigo_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionArmado" runat="server">
  <mobile:Panel id="PanelSeleccionArmado" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoArmado" runat="server" />
      <mobile:ObjectList id="olArmados" runat="server" OnItemCommand="olArmados_command" OnShowItemCommands="addCommandArmados" />
      <mobile:Command id="cmdCancelaArmado" runat="server" OnClick="cmdCancelaArmado_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolDatos" runat="server">
  <mobile:Panel id="PanelSolDatos" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label runat="server" Text="Estado de calidad:" />
      <mobile:TextBox id="txtIDEstadoCalidad" runat="server" />
      <mobile:Label runat="server" Text="Lote proveedor:" />
      <mobile:TextBox id="txtLoteProveedor" runat="server" />
      <mobile:Label runat="server" Text="Lote fabricante:" />
      <mobile:TextBox id="txtLoteFabricante" runat="server" />
      <mobile:Label runat="server" Text="Fecha de caducidad:" />
      <mobile:TextBox id="txtFechaCaducidad" runat="server" />
      <mobile:Label runat="server" Text="Armado:" />
      <mobile:Label id="lblArmadoID" runat="server" />
      <mobile:Label id="lblEstadoCalidad" runat="server" />
      <mobile:Label id="lblLoteProveedor" runat="server" />
      <mobile:Label id="lblLoteFabricante" runat="server" />
      <mobile:Label id="lblFechaCaducidad" runat="server" />
      <mobile:Label runat="server" Text="Observación:" />
      <mobile:TextBox id="txtObservacion" runat="server" />
      <mobile:Label runat="server" Text="Nota 1:" />
      <mobile:TextBox id="txtNota1" runat="server" />
      <mobile:Label runat="server" Text="Nota 2:" />
      <mobile:TextBox id="txtNota2" runat="server" />
      <mobile:Label id="lblObservacion" runat="server" />
      <mobile:Label id="lblNota1" runat="server" />
      <mobile:Label id="lblNota2" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoDatos" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Command id="cmdAceptaDatos" runat="server" OnClick="cmdAceptaDatos_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaDatos" runat="server" OnClick="cmdCancelaDatos_Click" Text="Cancelar" />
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
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaDocto" runat="server">
  <mobile:Panel id="PanelSeleccionaDocto" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
