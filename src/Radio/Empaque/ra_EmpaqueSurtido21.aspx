<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_EmpaqueSurtido21" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSelEtiquetaMaestra" runat="server">
  <mobile:Panel id="PanelSelEtiquetaMaestra" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:TextBox id="txtEtiquetaMaestra" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaMaestra" runat="server" OnClick="cmdAceptaEtiquetaMaestra_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaMaestra" runat="server" OnClick="cmdCancelaEtiquetaMaestra_Click" Text="Cancelar" />
      <mobile:Command id="cmdVista" runat="server" OnClick="cmdVista_Click" Text="Vista" />
      <mobile:Command id="cmdContinuar" runat="server" OnClick="cmdContinuar_Click" Text="Continuar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelDoctoSalida" runat="server">
  <mobile:Panel id="PanelSelDoctoSalida" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olDoctoSalida" runat="server" OnShowItemCommands="addCommand" OnItemCommand="olDoctoSalida_command" />
      <mobile:Command id="cmdCancelarDoctoSalida" runat="server" OnClick="cmdCancelarDoctoSalida_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelEtiquetaEmpaque" runat="server">
  <mobile:Panel id="PanelSelEtiquetaEmpaque" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta de empaque:" />
      <mobile:TextBox id="txtEtiquetaEmpaque" runat="server" />
      <mobile:Command id="cmdAceptaEtiquetaEmpaque" runat="server" OnClick="cmdAceptaEtiquetaEmpaque_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaEtiquetaEmpaque" runat="server" OnClick="cmdCancelaEtiquetaEmpaque_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmSelDatos" runat="server">
  <mobile:Panel id="PanelSelDatos" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Etiqueta maestra:" />
      <mobile:Label id="lblEtiquetaMaestra" runat="server" />
      <mobile:Label runat="server" Text="Etiqueta de empaque:" />
      <mobile:Label id="lblEtiquetaEmpaque" runat="server" />
      <mobile:Label runat="server" Text="Peso:" />
      <mobile:Label id="lblPeso" runat="server" />
      <mobile:Label runat="server" Text="Piezas:" />
      <mobile:Label id="lblPiezas" runat="server" />
      <mobile:Label runat="server" Text="Carga de camión:" />
      <mobile:TextBox id="txtCargaCamion" runat="server" />
      <mobile:Label runat="server" Text="Estado de registro de surtido:" />
      <mobile:TextBox id="txtIDEstadoRegistroSurtido" runat="server" />
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:TextBox id="txtProducto" runat="server" />
      <mobile:Command id="cmdAceptaDatos" runat="server" OnClick="cmdAceptaDatos_Click" Text="Aceptar" />
      <mobile:Command id="cmdCerrarEtiquetaEmpaque" runat="server" OnClick="cmdCerrarEtiquetaEmpaque_Click" Text="CerrarEtiquetaEmpaque" />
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
<mobile:Form id="frmConfirmaCantidadMenor" runat="server">
  <mobile:Panel id="PanelConfirmaCantidadMenor" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblConfirmaProductoCantidad" runat="server" />
      <mobile:Command id="cmdAceptarConfirmaCantidadMenor" runat="server" OnClick="cmdAceptarConfirmaCantidadMenor_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaConfirmaCantidadMenor" runat="server" OnClick="cmdCancelaConfirmaCantidadMenor_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
