<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ReimpresionEtiquetaEmpaque" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="frmSolicitaEtiquetaEmpaque" runat="server">
  <asp:Panel id="PanelSolicitaEtiquetaMaestra" runat="server">
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Etiqueta de empaque:" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <asp:Button id="cmdAceptarEtiqEmpaque" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarEtiqEmpaque" runat="server" Text="Cancelar" />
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
