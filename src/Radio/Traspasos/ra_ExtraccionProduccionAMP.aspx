<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ExtraccionProduccionAMP" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body>
<form id="frmSolicitaTipoContenedor" runat="server">
  <asp:Panel id="pnlSolicitaTipoContenedor" runat="server">
    <asp:Label id="Label22" runat="server" />
    <asp:Label id="Label23" runat="server" />
    <asp:DataList id="dlIDTipoContenedor" runat="server"><ItemTemplate><asp:LinkButton id="cmdTipoContenedor" runat="server" CommandArgument='<%# Eval("IDTipoContenedor") %>' Text='<%# Eval("Nombre") %>' /></ItemTemplate></asp:DataList>
    <asp:Button id="cmdCancelarTipoContenedor" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaProducto" runat="server">
  <asp:HiddenField id="HFCount" runat="server" />
  <asp:Panel id="PanelSolicitaProducto" runat="server">
    <asp:Label id="Label7" runat="server" />
    <asp:Label id="Label8" runat="server" />
    <asp:Label id="Label9" runat="server" Text="Producto:" />
    <asp:TextBox id="txtProducto" runat="server" />
    <asp:Button id="cmdAceptarProducto" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarProducto" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaCantidad" runat="server">
  <asp:Panel id="pnlSolicitaCantidad" runat="server">
    <asp:Label id="Label17" runat="server" />
    <asp:Label id="Label18" runat="server" />
    <asp:Label id="Label20" runat="server" Text="Cantidad:" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:Button id="cmdAceptarCantidad" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaUbicacion" runat="server">
  <asp:Panel id="PnlSolicitaUbicacion" runat="server">
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label4" runat="server" Text="Ubicación:" />
    <asp:Label id="lblUbicacion" runat="server" />
    <asp:Label id="Label24" runat="server" Text="Sector:" />
    <asp:Label id="lblSector" runat="server" />
    <asp:Label id="Label25" runat="server" Text="Pasillo:" />
    <asp:Label id="LblPasillo" runat="server" />
    <asp:Label id="Label26" runat="server" Text="X:" />
    <asp:Label id="lblPosX" runat="server" />
    <asp:Label id="Label27" runat="server" Text="Y:" />
    <asp:Label id="lblPosY" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Confirme la ubicación:" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:Button id="cmdAceptarUbicacion" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarUbicacion" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaPallet" runat="server">
  <asp:Panel id="pnlSolicitaPallet" runat="server">
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    <asp:Label id="Label10" runat="server" Text="Pallet:" />
    <asp:Label id="lblPallet" runat="server" />
    <asp:Label id="Label28" runat="server" Text="Producto:" />
    <asp:Label id="lblProducto" runat="server" />
    <asp:Label id="Label11" runat="server" Text="Cantidad:" />
    <asp:Label id="lblCantidad" runat="server" />
    <asp:Label id="Label12" runat="server" Text="Confirme el pallet:" />
    <asp:TextBox id="TxtPallet" runat="server" />
    <asp:Button id="cmdAceptarPallet" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarPallet" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmDistribuir" runat="server">
  <asp:HiddenField id="HFCuantosProd" runat="server" />
  <asp:Panel id="pnlDistribuir" runat="server">
    <asp:Label id="Label13" runat="server" />
    <asp:Label id="Label15" runat="server" />
    <asp:Label id="lblCuantos" runat="server" />
    <asp:Button id="cmdDistribuir" runat="server" Text="Distribuir" />
    <asp:Button id="cmdAgregar" runat="server" Text="Agregar" />
  </asp:Panel>
</form>
<form id="frmImprimir" runat="server">
  <asp:Panel id="pnlImprimir" runat="server">
    <asp:Label id="Label14" runat="server" />
    <asp:Label id="Label16" runat="server" />
    <asp:Button id="cmdImprimir" runat="server" Text="Imprimir" />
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
