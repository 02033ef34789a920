<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_CambiaTipoContenedor" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body>
<form id="frmSolicitaConjunto" runat="server">
  <asp:Panel id="PanelSolicitaConjunto" runat="server">
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Pallet:" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:Button id="cmdAceptarConjunto" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarConjunto" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaTipoConetedor" runat="server">
  <asp:Panel id="PanelSolicitaTipoContenedor" runat="server">
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" Text="Tipo de contenedor:" />
    <asp:DropDownList id="DDLIDTipoContenedor" runat="server" />
    <asp:Button id="cmdAceptarTipoContenedor" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarTipoContenedor" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMuestraMensaje" runat="server">
  <asp:Panel id="PanelMuestraMensaje" runat="server">
    <asp:Label id="Label19" runat="server" />
    <asp:Label id="Label21" runat="server" />
    <asp:Label id="lblMensaje" runat="server" />
    <asp:Button id="cmdAceptarMensaje" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
</body>
</html>
