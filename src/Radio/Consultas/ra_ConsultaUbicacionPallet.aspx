<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConsultaUbicacionPallet" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConsultaConjunto" runat="server">
  <mobile:Panel id="PanelConsultaProducto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olConjuntos" runat="server" />
      <mobile:Label id="lblnRegistros" runat="server" />
      <mobile:Label id="lblnCantidadPza" runat="server" />
      <mobile:Command id="cmdAceptar" runat="server" OnClick="cmdAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionUbicacion" runat="server">
  <mobile:Panel id="PanelSeleccionUbicacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:TextBox id="txtUbicacionID" runat="server" />
      <mobile:Command id="cmdAceptaUbicacion" runat="server" OnClick="cmdAceptaUbicacion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaUbicacion" runat="server" OnClick="cmdCancelaUbicacion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
