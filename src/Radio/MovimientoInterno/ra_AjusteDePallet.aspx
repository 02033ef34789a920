<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_AjusteDePallet" %>
<html>
<head id="Head1" runat="server"><title>Ajuste de pallet</title></head>
<body>
<form id="frmSolicitaPallet" runat="server">
  <asp:Panel id="PnlSolicitaPallet" runat="server">
    <asp:Label id="Label1" runat="server" Text="Ajuste de pallet" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Pallet:" />
    <asp:TextBox id="txtPallet" runat="server" />
    <asp:Button id="cmdAceptarPallet" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarPallet" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaTipoAjuste" runat="server">
  <asp:Panel id="PnlSolicitaTipoAjuste" runat="server">
    <asp:Label id="Label4" runat="server" Text="Ajuste de pallet" />
    <asp:Label id="Label6" runat="server" Text="Tipo de ajuste:" />
    <asp:DataList id="dlTipoAjuste" runat="server"><ItemTemplate><asp:HyperLink id="lnkTipoAjuste" runat="server" NavigateUrl='<%# "/LORSANIX/Radio/MovimientoInterno/ra_AjusteDePallet.aspx?IDTipoAjuste=" + Eval("ID") %>' Text='<%# Eval("Tipo") %>' /></ItemTemplate></asp:DataList>
    <asp:Button id="cmdCancelarTipoAjuste" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmCantidad" runat="server">
  <asp:Panel id="pnlCantidad" runat="server">
    <asp:Label id="Label19" runat="server" Text="Tipo de ajuste:" />
    <asp:Label id="LblTipoAjuste" runat="server" />
    <asp:Label id="Label9" runat="server" Text="Pallet:" />
    <asp:Label id="LblPallet" runat="server" />
    <asp:Label id="Label10" runat="server" Text="Producto:" />
    <asp:Label id="lblProducto" runat="server" />
    <asp:Label id="Label11" runat="server" Text="Cantidad:" />
    <asp:Label id="LblCantidad" runat="server" />
    <asp:Label id="Label12" runat="server" Text="Estado de calidad:" />
    <asp:Label id="LblEstadoCalidad" runat="server" />
    <asp:Label id="Label14" runat="server" />
    <asp:Label id="Label15" runat="server" Text="Cantidad a ajustar:" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:Label id="Label18" runat="server" Text="Observación:" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Button id="cmdAceptarCantidad" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantidad" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmMensaje" runat="server">
  <asp:Panel id="PnlMensaje" runat="server">
    <asp:Label id="Label5" runat="server" Text="Ajuste de pallet" />
    <asp:Label id="Label7" runat="server" Text="Mensaje:" />
    <asp:Label id="LblMensaje" runat="server" />
    <asp:Button id="cmdAceptarMensaje" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
<form id="frmMotivoAjuste" runat="server">
  <asp:Panel id="pnlMotivoAjuste" runat="server">
    <asp:Label id="Label8" runat="server" Text="Tipo de ajuste:" />
    <asp:Label id="LblTipoAjuste2" runat="server" />
    <asp:Label id="Label13" runat="server" Text="Motivo de ajuste:" />
    <asp:DataList id="dlMotivoAjuste" runat="server"><ItemTemplate><asp:HyperLink id="lnkMotivoAjuste" runat="server" NavigateUrl='<%# "/LORSANIX/Radio/MovimientoInterno/ra_AjusteDePallet.aspx?IDTipoAjuste=" + Request.QueryString["IDTipoAjuste"] + "&IDMotivoAjuste=" + Eval("IDMotivoAjuste") %>' Text='<%# Eval("Nombre") %>' /></ItemTemplate></asp:DataList>
    <asp:Button id="cmdCancelarMotivoAjuste" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmConfirma" runat="server">
  <asp:Panel id="PanelConfirma" runat="server">
    <asp:Label id="Label16" runat="server" Text="Tipo de ajuste:" />
    <asp:Label id="LblTipoAjuste3" runat="server" />
    <asp:Label id="Label17" runat="server" Text="Confirmación:" />
    <asp:Label id="lblObservacionAjusteACero" runat="server" Text="Observación:" Visible="false" />
    <asp:TextBox id="txtObservacionAjusteACero" runat="server" Visible="false" />
    <asp:Label id="lblConfirmacion" runat="server" />
    <asp:Button id="cmdAceptarConfirma" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarConfirma" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
</body>
</html>
