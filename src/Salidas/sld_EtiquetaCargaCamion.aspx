<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_EtiquetaCargaCamion" %>
<html>
<head><title>sld_EtiquetaCargaCamion</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtNumeroEtiquetas" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtNombreTipoEtiquetaMaestra" runat="server" />
    <input type="submit" value="cmdTipoEtiquetaMaestra" id="cmdTipoEtiquetaMaestra" runat="server" />
    <asp:TextBox id="txtIDTipoEtiquetaMaestra" runat="server" />
</form>
</body>
</html>
