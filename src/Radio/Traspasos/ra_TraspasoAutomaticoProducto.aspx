<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_traspasoAutomaticoProducto" %>
<html>
<head runat="server"><title>Traspaso automático por producto</title></head>
<body>
<form id="frmSolicitaUbicacion" runat="server" visible="false">
  <asp:Panel id="PanelSolicitaUbicacion" runat="server">
    <asp:Label id="Label7" runat="server" Text="Traspaso automático por producto" />
    <asp:Label id="Label8" runat="server" Text="Filtros" />
    <asp:Label id="Label9" runat="server" Text="Ubicación destino:" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:Label id="Label1" runat="server" Text="Sector:" />
    <asp:TextBox id="txtIDSector" runat="server" />
    <asp:Button id="cmdAceptarUbicacionSector" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacionSector" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMuestraMensaje" runat="server" visible="false">
  <asp:Panel id="PanelMuestraMensaje" runat="server">
    <asp:Label id="Label19" runat="server" Text="Traspaso automático por producto" />
    <asp:Label id="Label21" runat="server" Text="Mensaje:" />
    <asp:Label id="lblMensaje" runat="server" />
    <asp:Button id="cmdAceptarMensaje" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
<form id="frmSolicitaUbicacionOrigen" runat="server" visible="false">
  <asp:Panel id="PnlUbicacionOrigen" runat="server">
    <asp:Label id="Label2" runat="server" Text="Recolectar" />
    <asp:Label id="Label5" runat="server" Text="Sector:" />
    <asp:Label id="lblSector" runat="server" />
    <asp:Label id="Label10" runat="server" Text="Pasillo:" />
    <asp:Label id="lblPasillo" runat="server" />
    <asp:Label id="Label11" runat="server" Text="Lado:" />
    <asp:Label id="lblLado" runat="server" />
    <asp:Label id="Label6" runat="server" Text="X, Y:" />
    <asp:Label id="lblXY" runat="server" />
    <asp:Label id="Label23" runat="server" Text="Ubicación:" />
    <asp:Label id="lblNombreUbicacion" runat="server" />
    <asp:Label id="Label14" runat="server" Text="Cantidad:" />
    <asp:Label id="lblCantidad" runat="server" />
    <asp:Label id="Label20" runat="server" Text="Producto:" />
    <asp:Label id="lblProducto" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Confirme" />
    <asp:Label id="Label4" runat="server" Text="Ubicación origen:" />
    <asp:TextBox id="txtIDUbicacionOrigen" runat="server" />
    <asp:Label id="Label17" runat="server" Text="Producto:" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:Button id="cmdAceptarUbicacionOrigen" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacionOrigen" runat="server" Text="Cancelar" />
    <asp:Button id="cmdDistribuir" runat="server" Text="Distribuir" />
  </asp:Panel>
</form>
<form id="frmSolicitaUbicacionDestino" runat="server" visible="false">
  <asp:Panel id="pnlSolicitaUbicacionDestino" runat="server">
    <asp:Label id="Label13" runat="server" Text="Productos recolectados" />
    <asp:DataList id="dlProductos" runat="server"><ItemTemplate><%# Eval("IDProducto") %> <%# Eval("NombreProducto") %> <%# Eval("CantidadTransito") %></ItemTemplate></asp:DataList>
    <asp:Label id="Label22" runat="server" Text="Sector:" />
    <asp:Label id="lblSectorDest" runat="server" />
    <asp:Label id="Label24" runat="server" Text="Pasillo:" />
    <asp:Label id="lblPasilloDest" runat="server" />
    <asp:Label id="Label31" runat="server" Text="Lado:" />
    <asp:Label id="lblLadoDest" runat="server" />
    <asp:Label id="Label33" runat="server" Text="X, Y:" />
    <asp:Label id="lblXYDest" runat="server" />
    <asp:Label id="Label30" runat="server" Text="Ubicación:" />
    <asp:Label id="lblNombreUbicacionDest" runat="server" />
    <asp:Label id="Label15" runat="server" Text="Confirme" />
    <asp:Label id="Label16" runat="server" Text="Ubicación destino:" />
    <asp:TextBox id="txtIDUbicacionDestino" runat="server" />
    <asp:Button id="cmdAceptarUbicacionDestino" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacionDestino" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
</body>
</html>
