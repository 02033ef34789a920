<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_CamionRemision" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific11" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConsultaEtiqueta" runat="server">
  <mobile:Panel id="PanelConsultaEtiqueta" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblNombreEstado" runat="server" />
      <mobile:Command id="cmdRegresar" runat="server" OnClick="cmdRegresar_Click" Text="Regresar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSeleccionAnden" runat="server">
  <mobile:Panel id="PanelSeleccionAnden" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Andén:" />
      <mobile:TextBox id="txtAndenID" runat="server" />
      <mobile:Command id="cmdAceptaAnden" runat="server" OnClick="cmdAceptaAnden_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaAnden" runat="server" OnClick="cmdCancelaAnden_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSolEtiquetaMaestra" runat="server">
  <mobile:Panel id="PanelSolEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaM" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaM" runat="server" OnClick="cmdAceptaEtiquetaM_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaM" runat="server" OnClick="cmdCancelaEtiquetaM_Click" Text="Cancelar" />
      <mobile:Command id="cmdRemisiona" runat="server" OnClick="cmdRemisiona_Click" Text="Remisionar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
