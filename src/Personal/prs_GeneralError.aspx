<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_GeneralError" %>
<html>
<head><title>Error</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <asp:Label id="lblError" runat="server" />
    <asp:Label id="Label1" runat="server" />
</form>
</body>
</html>
