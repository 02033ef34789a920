<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_PasilloSurtidoDinamico" %>
<html>
<head runat="server"><title>Pasillo surtido dinámico</title></head>
<body>
<form id="frmSolicitaUbicacion" runat="server" visible="false">
  <asp:Panel id="PanelSolicitaUbicacion" runat="server">
    <asp:Label id="Label7" runat="server" Text="Pasillo surtido dinámico" />
    <asp:Label id="Label8" runat="server" />
    <asp:Label id="Label9" runat="server" Text="Ubicación:" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:Button id="cmdAceptarUbicacion" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacion" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaProducto" runat="server" visible="false">
  <asp:Panel id="PanelSolicitaProducto" runat="server">
    <asp:Label id="Label1" runat="server" Text="Pasillo surtido dinámico" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Producto:" />
    <asp:TextBox id="txtProducto" runat="server" />
    <asp:Button id="cmdAceptarProducto" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarProducto" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaCantidad" runat="server" visible="false">
  <asp:Panel id="PanelSolicitaCantidad" runat="server">
    <asp:Label id="Label4" runat="server" Text="Pasillo surtido dinámico" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" Text="Cantidad:" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:Button id="cmdAceptarCantidad" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaUbicacionDestino" runat="server" visible="false">
  <asp:Panel id="PanelSolicitaUbicacionDestino" runat="server">
    <asp:Label id="Label10" runat="server" Text="Pasillo surtido dinámico" />
    <asp:Label id="Label11" runat="server" />
    <asp:Label id="Label12" runat="server" Text="Ubicación destino:" />
    <asp:TextBox id="txtIDUbicacionDestino" runat="server" />
    <asp:Button id="cmdAcptarUbicacionDestino" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacionDestino" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmConfirmaDatos" runat="server" visible="false">
  <asp:Panel id="PnlConfirmaDatos" runat="server">
    <asp:Label id="Label13" runat="server" Text="Pasillo surtido dinámico" />
    <asp:Label id="Label14" runat="server" Text="Mínimo a ordenar:" />
    <asp:TextBox id="TxtMinimoOrdenar" runat="server" />
    <asp:Label id="Label15" runat="server" Text="Máximo a reordenar:" />
    <asp:TextBox id="TxtReordenar" runat="server" />
    <asp:Label id="Label16" runat="server" Text="Prioridad:" />
    <asp:TextBox id="TxtPrioridad" runat="server" />
    <asp:Button id="BtnAceptaConfirma" runat="server" Text="Aceptar" />
    <asp:Button id="BtnCancelarConfirma" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMuestraMensaje" runat="server" visible="false">
  <asp:Panel id="PanelMuestraMensaje" runat="server">
    <asp:Label id="Label19" runat="server" Text="Pasillo surtido dinámico" />
    <asp:Label id="Label21" runat="server" Text="Mensaje:" />
    <asp:Label id="lblMensaje" runat="server" />
    <asp:Button id="cmdAceptarMensaje" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
</body>
</html>
