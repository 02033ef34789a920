<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_TraspasosPiezaCalidad" %>
<html>
<head id="Head1" runat="server"><title>Traspaso de piezas calidad</title></head>
<body>
<form id="frmSolicitaUbicacion" runat="server">
  <asp:Panel id="PanelSolicitaUbicacion" runat="server">
    <asp:Label id="Label7" runat="server" Text="Traspaso de piezas calidad" />
    <asp:Label id="Label8" runat="server" />
    <asp:Label id="Label9" runat="server" Text="Ubicación:" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:Button id="cmdAceptarUbicacion" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacion" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaProducto" runat="server">
  <asp:Panel id="PanelSolicitaProducto" runat="server">
    <asp:Label id="Label1" runat="server" Text="Traspaso de piezas calidad" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Producto:" />
    <asp:TextBox id="txtProducto" runat="server" />
    <asp:Button id="cmdAceptarProducto" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarProducto" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaCantidad" runat="server">
  <asp:Panel id="PanelSolicitaCantidad" runat="server">
    <asp:Label id="Label4" runat="server" Text="Traspaso de piezas calidad" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" Text="Cantidad:" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:Button id="cmdAceptarCantidad" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaEstadoCalidad" runat="server">
  <asp:Panel id="PanelSolicitaEstadoCalidad" runat="server">
    <asp:Label id="Label13" runat="server" Text="Traspaso de piezas calidad" />
    <asp:Label id="Label14" runat="server" />
    <asp:Label id="Label15" runat="server" Text="Estado de calidad:" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:Button id="cmdAceptaCalidad" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelaCalidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaUbicacionDestino" runat="server">
  <asp:Panel id="PanelSolicitaUbicacionDestino" runat="server">
    <asp:Label id="Label10" runat="server" Text="Traspaso de piezas calidad" />
    <asp:Label id="Label11" runat="server" />
    <asp:Label id="Label12" runat="server" Text="Ubicación destino:" />
    <asp:TextBox id="txtIDUbicacionDestino" runat="server" />
    <asp:Button id="cmdAcptarUbicacionDestino" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacionDestino" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMuestraMensaje" runat="server">
  <asp:Panel id="PanelMuestraMensaje" runat="server">
    <asp:Label id="Label19" runat="server" Text="Traspaso de piezas calidad" />
    <asp:Label id="Label21" runat="server" Text="Mensaje:" />
    <asp:Label id="lblMensaje" runat="server" />
    <asp:Button id="cmdAceptarMensaje" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
</body>
</html>
