<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConsultaEtiquetaEmpaque" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body>
<form id="frmSolicitaEmbarque" runat="server">
  <asp:Panel id="pnlSolicitaEmbarque" runat="server">
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" Text="Embarque:" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:Button id="cmdAceptaEmbarque" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarEmbarque" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaEtiquetaEmpaque" runat="server">
  <asp:Panel id="pnlSolicitaEtiquetaEmpaque" runat="server">
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label7" runat="server" Text="Etiqueta de empaque:" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <asp:DataList id="DLEtiquetaEmpaque" runat="server"><ItemTemplate><%# Eval("EtiquetaEmpaque") %></ItemTemplate></asp:DataList>
    <asp:Button id="cmdAceptarEtiquetaEmpaque" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarEtiquetaEmpaque" runat="server" Text="Cancelar" />
    <asp:Button id="cmdCerrarEtiquetaEmpaque" runat="server" Text="CerrarEtiquetaEmpaque" />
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
