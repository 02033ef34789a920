<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_EtiquetaInventarioInicial" %>
<html>
<head><title>inv_EtiquetaInventarioInicial</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtNumeroEtiquetas" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
</form>
</body>
</html>
