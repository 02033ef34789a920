<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ControlCalidad" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body>
<form id="frmSolicitaConjunto" runat="server">
  <asp:Panel id="PanelSolicitaConjunto" runat="server">
    <asp:Label id="Label1" runat="server" Text="Control de Calidad" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Pallet" />
    <asp:TextBox id="txtConjunto" runat="server" />
    <asp:Button id="cmdAceptarConjunto" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarConjunto" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaCantidad" runat="server">
  <asp:Panel id="PanelSolicitaCantidad" runat="server">
    <asp:Label id="Label10" runat="server" Text="Control de Calidad" />
    <asp:Label id="Label11" runat="server" />
    <asp:Label id="Label24" runat="server" Text="Pallet" />
    <asp:Label id="lblConjunto" runat="server" />
    <asp:Label id="Label13" runat="server" Text="Producto" />
    <asp:Label id="lblProducto" runat="server" />
    <asp:Label id="Label15" runat="server" Text="Cantidad" />
    <asp:Label id="lblCantidad" runat="server" />
    <asp:Label id="Label14" runat="server" Text="Estado de calidad" />
    <asp:Label id="lblEstadoCalidad" runat="server" />
    <asp:Label id="Label12" runat="server" Text="Cantidad a cambiar" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:Button id="cmdAceptarCantidad" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmEstadoCalidad" runat="server">
  <asp:Panel id="pnlEstadoCalidad" runat="server">
    <asp:Label id="Label4" runat="server" Text="Control de Calidad" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" Text="Estado de calidad" />
    <asp:DataList id="dlEstadoCalidad" runat="server"><ItemTemplate><asp:LinkButton id="cmdEstadoCalidad" runat="server" CommandArgument='<%# Eval("IDEstadoCalidad") %>' Text='<%# Eval("EstadoCalidad") %>' /></ItemTemplate></asp:DataList>
    <asp:Button id="cmdCancelarEstadoCalidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMotivoCalidad" runat="server">
  <asp:Panel id="pnlMotivoCalidad" runat="server">
    <asp:Label id="Label25" runat="server" Text="Control de Calidad" />
    <asp:Label id="Label26" runat="server" />
    <asp:Label id="Label27" runat="server" Text="Motivo" />
    <asp:DataList id="dlMotivoCalidad" runat="server"><ItemTemplate><asp:LinkButton id="cmdMotivoCalidad" runat="server" CommandArgument='<%# Eval("IDMotivoControlCalidad") %>' Text='<%# Eval("Nombre") %>' /></ItemTemplate></asp:DataList>
    <asp:Button id="cmdCancelarMotivoCalidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMuestraMensaje" runat="server">
  <asp:Panel id="PanelMuestraMensaje" runat="server">
    <asp:Label id="Label19" runat="server" Text="Control de Calidad" />
    <asp:Label id="Label21" runat="server" />
    <asp:Label id="lblMensaje" runat="server" />
    <asp:Button id="cmdAceptarMensaje" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
<form id="frmConfirmaCambio" runat="server">
  <asp:Panel id="pnlConfirmaCambio" runat="server">
    <asp:Label id="Label16" runat="server" Text="Control de Calidad" />
    <asp:Label id="Label17" runat="server" />
    <asp:Label id="lblConfirmaCambio" runat="server" />
    <asp:Button id="cmdAceptarConfirma" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarConfirma" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
</body>
</html>
