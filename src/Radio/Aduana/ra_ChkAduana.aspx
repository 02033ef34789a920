<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ChkAduana" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionaPallet" runat="server">
  <mobile:Panel id="PanelSeleccionaPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet" />
      <mobile:TextBox id="txtPalletID" runat="server" />
      <mobile:Command id="cmdAceptaPallet" runat="server" OnClick="cmdAceptaPallet_Click" Text="Aceptar" />
      <mobile:Command id="cmdRecepcion" runat="server" OnClick="cmdRecepcion_Click" Text="Andén" />
      <mobile:Command id="cmdRecibeAduana" runat="server" OnClick="cmdRecibeAduana_Click" Text="Menú" />
      <mobile:Command id="cmdConfirmaAduana" runat="server" OnClick="cmdConfirmaAduana_Click" Text="ConfirmaAduana" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDoctoIngreso" runat="server">
  <mobile:Panel id="PanelDoctoIngreso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDoctosIngreso" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDoctosIngreso_command" AutoGenerateFields="False">
        <Field DataField="Documento" />
      </mobile:ObjectList>
      <mobile:Command id="cmdAduanaAcepta" runat="server" OnClick="cmdAduanaAcepta_Click" Text="Andén" />
      <mobile:Command id="cmdAduanaMenu" runat="server" OnClick="cmdAduanaMenu_Click" Text="Menú" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmVerificacion" runat="server">
  <mobile:Panel id="PanelVerificacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet:" />
      <mobile:TextBox id="txtConjuntoID" runat="server" />
      <mobile:Label id="lblConjuntoID" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:TextBox id="txtCantidad" runat="server" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtIDProducto" runat="server" />
      <mobile:Label id="lblIDProducto" runat="server" />
      <mobile:Label runat="server" Text="Estado de calidad:" />
      <mobile:TextBox id="txtEstadoCalidad" runat="server" />
      <mobile:Label id="lblEstadoCalidad" runat="server" />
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
      <mobile:Command id="cmdConfirmaAceptar" runat="server" OnClick="cmdConfirmaAceptar_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAceptar" runat="server" OnClick="cmdCancelaAceptar_Click" Text="Rechazar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Label id="lblTituloAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionAnden" runat="server">
  <mobile:Panel id="PanelSeleccionAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Andén" />
      <mobile:TextBox id="txtNumAnden" runat="server" />
      <mobile:Command id="cmdAndenAceptar" runat="server" OnClick="cmdAndenAceptar_Click" Text="Aceptar" />
      <mobile:Command id="cmdAndenCancelar" runat="server" OnClick="cmdAndenCancelar_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
