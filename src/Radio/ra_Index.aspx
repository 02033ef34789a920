<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_Index" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmMenuPrincipal" runat="server">
  <mobile:Panel id="PanelPrincipal" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuPrincipal" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuPrincipal" runat="server" />
      <mobile:Command id="cmdAceptaOpcionMain" runat="server" OnClick="cmdAceptaOpcionMain_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionMain" runat="server" OnClick="cmdCancelaOpcionMain_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuTareaAutomatica" runat="server">
  <mobile:Panel id="PanelTareaAutomatica" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuTareaAutomatica" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuTareaAuto" runat="server" />
      <mobile:Command id="cmdAceptaOpcionTareaAuto" runat="server" OnClick="cmdAceptaOpcionTareaAuto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionTareaAuto" runat="server" OnClick="cmdCancelaOpcionTareaAuto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuConsulta" runat="server">
  <mobile:Panel id="PanelConsulta" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuConsulta" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuConsulta" runat="server" />
      <mobile:Command id="cmdAceptaOpcionConsulta" runat="server" OnClick="cmdAceptaOpcionConsulta_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionConsulta" runat="server" OnClick="cmdCancelaOpcionConsulta_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuMovInterno" runat="server">
  <mobile:Panel id="PanelMovInterno" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuMovInterno" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuMovInterno" runat="server" />
      <mobile:Command id="cmdAceptaOpcionMovInterno" runat="server" OnClick="cmdAceptaOpcionMovInterno_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionMovInterno" runat="server" OnClick="cmdCancelaOpcionMovInterno_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuRecepcionVerificacion" runat="server">
  <mobile:Panel id="PanelRecepcionVerificacion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuRecepcionVerificacion" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuRecepcionVer" runat="server" />
      <mobile:Command id="cmdAceptaOpcionRecepcionVer" runat="server" OnClick="cmdAceptaOpcionRecepcionVer_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionRecepcionVer" runat="server" OnClick="cmdCancelaOpcionRecepcionVer_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuCargaCamion" runat="server">
  <mobile:Panel id="PanelCargaCamion" runat="server">
    <mobile:DeviceSpecific id="Devicespecific6" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuCargaCamion" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuCargaCamion" runat="server" />
      <mobile:Command id="cmdAceptaOpcionCargaCamion" runat="server" OnClick="cmdAceptaOpcionCargaCamion_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionCargaCamion" runat="server" OnClick="cmdCancelaOpcionCargaCamion_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuTraspaso" runat="server">
  <mobile:Panel id="PanelTraspaso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific7" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuTraspaso" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuTraspaso" runat="server" />
      <mobile:Command id="cmdAceptaOpcionTraspaso" runat="server" OnClick="cmdAceptaOpcionTraspaso_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionTraspaso" runat="server" OnClick="cmdCancelaOpcionTraspaso_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuResurtido" runat="server">
  <mobile:Panel id="PanelResurtido" runat="server">
    <mobile:DeviceSpecific id="Devicespecific8" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuResurtido" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuResurtido" runat="server" />
      <mobile:Command id="cmdAceptaOpcionResurtido" runat="server" OnClick="cmdAceptaOpcionResurtido_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionResurtido" runat="server" OnClick="cmdCancelaOpcionResurtido_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuInventario" runat="server">
  <mobile:Panel id="PanelInventario" runat="server">
    <mobile:DeviceSpecific id="Devicespecific9" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuInventario" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuInventario" runat="server" />
      <mobile:Command id="cmdAceptaOpcionInventario" runat="server" OnClick="cmdAceptaOpcionInventario_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionInventario" runat="server" OnClick="cmdCancelaOpcionInventario_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmMenuAndenPatio" runat="server">
</mobile:Form>
<mobile:Form id="frmMenuUtileria" runat="server">
  <mobile:Panel id="PanelUtileria" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP1" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmAndenPatio" runat="server">
  <mobile:Panel id="PanelAndenPatio" runat="server">
    <mobile:DeviceSpecific id="Devicespecific10" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuAndenPatio" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuAndenPatio" runat="server" />
      <mobile:Command id="cmdAceptaOpcionAndenPatio" runat="server" OnClick="cmdAceptaOpcionAndenPatio_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionAndenPatio" runat="server" OnClick="cmdCancelaOpcionAndenPatio_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmInterleaving" runat="server">
  <mobile:Panel id="PanelInterleaving" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecificP2" runat="server"><Choice><ContentTemplate>
      <mobile:List id="lstMenuInterleaving" runat="server" />
      <mobile:Label runat="server" Text="Opción:" />
      <mobile:TextBox id="txtOpcionMenuInterleaving" runat="server" />
      <mobile:Command id="cmdAceptaOpcionInterleaving" runat="server" OnClick="cmdAceptaOpcionInterleaving_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaOpcionInterleaving" runat="server" OnClick="cmdCancelaOpcionInterleaving_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
