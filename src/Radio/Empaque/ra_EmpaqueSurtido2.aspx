<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_EmpaqueSurtido2" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body>
<form id="frmSolicitaEtiquetaMaestra" runat="server">
  <asp:Panel id="PanelSolicitaEtiquetaMaestra" runat="server">
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" Text="Etiqueta maestra:" />
    <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    <asp:Button id="cmdAceptarEtiqMaestra" runat="server" Text="Aceptar" />
    <asp:Button id="cmdAgregaEtiqMaestra" runat="server" Text="AgregaEtiqMaestra" />
    <asp:Button id="cmdCancelarEtiqMaestra" runat="server" Text="Cancelar" />
    <asp:Button id="cmdImprimeEtiEmpaque" runat="server" Text="ImprimeEtiEmpaque" />
  </asp:Panel>
</form>
<form id="frmSolicitaDoctoSalida" runat="server">
  <asp:Panel id="PanelSolicitaConjunto" runat="server">
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    <asp:DataList id="dlIDDocumentoSalida" runat="server"><ItemTemplate><asp:LinkButton id="cmdIDDocumentoSalida" runat="server" CommandName='<%# Eval("IDDocumentoSalida") %>' Text='<%# Eval("Descripcion") %>' /></ItemTemplate></asp:DataList>
    <asp:Label runat="server" Text="Documento de salida:" />
    <asp:TextBox id="txtIDDocumentoSalida" runat="server" />
    <asp:Button id="cmdCancelarDoctoSalida" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaEtiquetaEmpaque" runat="server">
  <asp:Panel id="PanelSolicitaEtiquetaEmpaque" runat="server">
    <asp:Label id="Label7" runat="server" />
    <asp:Label id="Label8" runat="server" />
    <asp:Label id="Label9" runat="server" Text="Etiqueta de empaque:" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <asp:Button id="cmdAceptarEtiqEmpaque" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarEtiqEmpaque" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmSolicitaCantidadProducto" runat="server">
  <asp:Panel id="PanelSolicitaCantidadProducto" runat="server">
    <asp:Label id="Label10" runat="server" />
    <asp:Label id="Label11" runat="server" />
    <asp:Label id="Label24" runat="server" Text="Etiqueta maestra:" />
    <asp:Label id="lblEtiquetaMaestra" runat="server" />
    <asp:Label id="Label13" runat="server" Text="Etiqueta de empaque:" />
    <asp:Label id="lblEtiquetaEmpaque" runat="server" />
    <asp:Label id="Label14" runat="server" Text="Peso:" />
    <asp:Label id="lblPeso" runat="server" />
    <asp:Label id="Label15" runat="server" Text="Piezas:" />
    <asp:Label id="lblPiezas" runat="server" />
    <asp:Label id="Label12" runat="server" Text="Producto:" />
    <asp:TextBox id="txtCantidadProducto" runat="server" />
    <asp:Label runat="server" Text="Carga de camión:" />
    <asp:TextBox id="txtCargaCamion" runat="server" />
    <asp:Label runat="server" Text="Estado de registro de surtido:" />
    <asp:TextBox id="txtIDEstadoRegistroSurtido" runat="server" />
    <asp:Button id="cmdAceptarCantProducto" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantProducto" runat="server" Text="Cancelar" />
    <asp:Button id="cmdVistaEtiMaestra" runat="server" Text="VistaEtiMaestra" />
    <asp:Button id="cmdTipoEmpaque" runat="server" Text="TipoEmpaque" />
    <asp:Button id="cmdCerrarEtiqueta" runat="server" Text="CerrarEtiqueta" />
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
<form id="frmConfirmaCantidadMenor" runat="server" visible="false">
  <asp:Panel id="PanelConfirmaCantidadMenor" runat="server">
    <asp:Label id="Label16" runat="server" />
    <asp:Label id="Label17" runat="server" />
    <asp:Label id="lblConfirmaProductoCantidad" runat="server" />
    <asp:Button id="cmdAceptarCantidadMenor" runat="server" Text="Aceptar" />
    <asp:Button id="cmdCancelarCantidadMenor" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
<form id="frmVistaEtiMaestra" runat="server" visible="false">
  <asp:Panel id="PanelVistaEtiMaestra" runat="server">
    <asp:Label id="Label20" runat="server" />
    <asp:Label id="Label22" runat="server" />
    <asp:Label id="Label23" runat="server" />
    <asp:DataList id="dlDetEtiMaestra" runat="server"><ItemTemplate><%# Eval("Descripcion") %> <%# Eval("Cantidad") %></ItemTemplate></asp:DataList>
    <asp:Label id="Label18" runat="server" />
    <asp:DataList id="DlDetEmpacado" runat="server"><ItemTemplate><%# Eval("EtiquetaEmpaque") %> <%# Eval("Descripcion") %> <%# Eval("Cantidad") %></ItemTemplate></asp:DataList>
    <asp:Label id="Label33" runat="server" />
    <asp:DataList id="DlPendienteSurtir" runat="server"><ItemTemplate><%# Eval("IDProducto") %> <%# Eval("Nombre") %> <%# Eval("Cantidad") %></ItemTemplate></asp:DataList>
    <asp:Button id="cmdAceptarVistaEtiMaestra" runat="server" Text="Aceptar" />
  </asp:Panel>
</form>
<form id="frmTipoEmpaque" runat="server">
  <asp:Panel id="PanelTipoEmpaque" runat="server">
    <asp:Label id="Label30" runat="server" />
    <asp:Label id="Label31" runat="server" />
    <asp:Label id="Label32" runat="server" />
    <asp:Label id="lblNumeroGuia" runat="server" Text="Número de guía:" />
    <asp:TextBox id="txtNumeroGuia" runat="server" />
    <asp:DataList id="dlTipoEmpaque" runat="server"><ItemTemplate><asp:LinkButton id="cmdIDTipoEmpaque" runat="server" CommandName='<%# Eval("IDTipoEmpaque") %>' CommandArgument='<%# Eval("Nombre") %>' Text='<%# Eval("Nombre") %>' /></ItemTemplate></asp:DataList>
    <asp:Label runat="server" Text="Tipo de empaque:" />
    <asp:TextBox id="txtIDTipoEmpaque" runat="server" />
    <asp:Button id="cmdCancelarTipoEmpaque" runat="server" Text="Cancelar" />
  </asp:Panel>
</form>
</body>
</html>
