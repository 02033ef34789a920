<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_AsociaContenedorUbicacion" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="frmSolicitaUbicacion" runat="server">
  <asp:Panel id="PanelSolicitaUbicacion" runat="server">
    <asp:Label id="Label7" runat="server" />
    <asp:Label id="Label8" runat="server" />
    <asp:Label id="Label9" runat="server" Text="Ubicación:" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:Button id="cmdAceptarUbicacion" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacion" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaContenedor" runat="server">
  <asp:Panel id="PanelSolicitaContenedor" runat="server">
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Contenedor:" />
    <asp:TextBox id="txtIDContenedor" runat="server" />
    <asp:Button id="cmdAceptarContenedor" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarContenedor" runat="server" Text="Cancelar" />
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
