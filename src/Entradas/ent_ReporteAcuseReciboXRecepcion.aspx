<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReporteAcuseReciboXRecepcion" %>
<html>
<head><title>ent_ReporteAcuseReciboXRecepcion</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" />
    <asp:TextBox id="txtPosiciones" runat="server" />
    <asp:TextBox id="txtNombreColumnas" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtLibera" runat="server" />
    <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <asp:TextBox id="txtIDRecepcion" runat="server" />
    <asp:TextBox id="txtTotalPeso" runat="server" />
    <asp:TextBox id="txtTotalVolumen" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:Label id="lblNombreOperador" runat="server" />
    <asp:TextBox id="txtNombreOperador" runat="server" />
    <asp:Label id="lblPlacaTractor" runat="server" />
    <asp:TextBox id="txtPlacaTractor" runat="server" />
    <asp:Label id="lblNoEcoTractor" runat="server" />
    <asp:TextBox id="txtNoEcoTractor" runat="server" />
    <asp:Label id="lblPlacaRemolque1" runat="server" />
    <asp:TextBox id="txtPlacaRemolque1" runat="server" />
    <asp:Label id="lblNoEcoRemolque1" runat="server" />
    <asp:TextBox id="txtNoEcoRemolque1" runat="server" />
    <asp:Label id="lblPlacaRemolque2" runat="server" />
    <asp:TextBox id="txtPlacaRemolque2" runat="server" />
    <asp:Label id="lblNoEcoRemolque2" runat="server" />
    <asp:TextBox id="txtNoEcoRemolque2" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdConfiguracion" id="cmdConfiguracion" runat="server" />
    <input type="submit" value="cmdImprimir" id="cmdImprimir" runat="server" />
    <input type="submit" value="cmdCerrar" id="cmdCerrar" runat="server" />
    <input type="submit" value="cmdCerrar2" id="cmdCerrar2" runat="server" />
    <asp:TextBox id="txtTipo" runat="server" />
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" />
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" />
    <asp:Label id="lblTipo" runat="server" />
</form>
</body>
</html>
